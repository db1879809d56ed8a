' A Windows Forms user control for choosing a publisher: first a publisher kind in one combo box,
' then, depending on that kind, an identifier from a user picker, a user-group picker, a metafield
' combo box or an email text box. The type combo box is filled when PublisherSelectorMode is set,
' or on Load if the mode was never set. A change of type runs the SelectedIndexChanged handler,
' which calls HideControls to swap the visible input and then raises ValueChanged.
' PublisherIdentifier, PublisherDisplayName and IsValid all read from the input that matches the
' current PublisherType. Option Compare Text makes string equality here case-insensitive,
' including the field-name match in the PublisherIdentifier setter.
Option Compare Text
Imports GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Constants
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Fundamentals.Label
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.SharedControls.Common
Imports GartaNia.Client.Controls
Imports GartaNia.Client.UserInterface.User
Imports GartaNia.Client.UI.Functions
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MetaForms
Namespace UserInterface.Controls
''' <summary>
''' Represents a control to chose who or what wull be Publisher
''' </summary>
Public Class PublisherSelector
    Inherits UserControl

    Public Class PublisherTypeComboBoxItem
        Inherits ComboBoxItem(Of [PublisherType])

        Sub New(ByVal publisherType As [PublisherType])
            ' The display text comes from EnumValueToLabel, so the combo box shows a label while
            ' Value keeps the enum member that PublisherType returns.
            MyBase.New(publisherType, Common.EnumValueToLabel.EnumValueToString(publisherType))
        End Sub
    End Class

    Public Class PublisherFromFieldComboBoxItem
        Inherits ComboBoxItem(Of String)

        Sub New(ByVal field As Field)
            ' Value is the field's Name, which PublisherIdentifier returns for picker-based types.
            ' Display is the DisplayName shown to the user and returned by PublisherDisplayName.
            MyBase.New(field.Name, field.DisplayName)
        End Sub
    End Class


    ''' <summary>
    ''' Names the single input that HideControls leaves in place. None and TextBox also hide the
    ''' PublishedByLabelX caption.
    ''' </summary>
    Private Enum DisplayMode
        None
        Picker
        UserSelector
        UserGroupSelector
        TextBox
    End Enum

    ''' <summary>
    ''' Indicates the value of a propertiy has changed
    ''' </summary>
    Public Event ValueChanged(ByVal PublisherSelector As PublisherSelector)

    ''' <summary>
    ''' The type selected before the latest change. The SelectedIndexChanged handler compares
    ''' against it so that moving between two types of the same group, such as SpecificPerson to
    ''' ModelWorkflowRole, keeps the current input instead of clearing it.
    ''' </summary>
    Private _OldPublisherType As PublisherType
    Private _AllowedTypes As System.Collections.Generic.List(Of PublisherType)
    Private _PublisherSelectorMode As PublisherSelectorMode = PublisherSelectorMode.MailRecipients
    ''' <summary>
    ''' Set by the PublisherSelectorMode setter after it fills the type combo box, so Load does not
    ''' fill it a second time.
    ''' </summary>
    Private _IsPublisherSelectorModeSet As Boolean = False
    ''' <summary>
    ''' Reset on every IsValid read and filled only when an email list fails validation.
    ''' </summary>
    Public ErrorMessage As String = Nothing
    ''' <summary>
    ''' The constructor and the setter copy this value to UserGroupControl.
    ''' </summary>
    Private _TypeOpenParentForm As OpenFormMode = OpenFormMode.GetDataFromParent
    ''' <summary>Initializes a new instance of the <see cref="PublisherSelector"/> class.</summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        UserGroupControl.TypeOpenParentForm = TypeOpenParentForm
    End Sub

    Public Sub PublisherSelector_OnLoad(sender As Object, e As EventArgs) Handles Me.Load
        ' The fill is skipped in the designer and when the mode setter has already filled the
        ' list.
        If (Not Me.DesignMode AndAlso Not _IsPublisherSelectorModeSet) Then
            Me.FillPublishedByTypeComboBoxEx()
        End If
    End Sub
    ''' <summary>
    ''' Handles the SelectedIndexChanged event of the PublishedByTypeComboBoxEx control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub PublishedByTypeComboBoxEx_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles PublishedByTypeComboBoxEx.SelectedIndexChanged
        Select Case PublisherType
            Case PublisherType.ModelWorkflowRole, PublisherType.SpecificPerson
                ' The picker is cleared and shown only when arriving from a type outside this
                ' pair. HideControls(UserSelector) still runs every time; it hides the other
                ' inputs and leaves the picker and its selection as they are.
                If ((_OldPublisherType <> PublisherType.ModelWorkflowRole) AndAlso (_OldPublisherType <> PublisherType.SpecificPerson)) Then
                    Me.UserPickerControl.Clear()
                    Me.UserPickerControl.Visible = True
                    Me.PublishedByLabelX.Text = Fundamentals.Label.GetLabel("@General_SelectPerson")
                End If
                HideControls(DisplayMode.UserSelector)
                Exit Select
            ' The metafield list is rebuilt only when arriving from outside this pair. Switching
            ' between the two receiver types keeps the loaded list and its selection.
            Case [PublisherType].PreviousWorkflowRecieverFromIgnoreInitiators, [PublisherType].PreviousWorkflowReciever
                If ((_OldPublisherType <> PublisherType.PreviousWorkflowRecieverFromIgnoreInitiators) AndAlso (_OldPublisherType <> PublisherType.PreviousWorkflowReciever)) Then
                    FillPublishedByWithPickerList(PublisherType)
                End If
            Case PublisherType.Initiator, PublisherType.PreviousWorkflowInitiator, PublisherType.SupervisorOfPreviousWorkflowInitiator, PublisherType.Previous, PublisherType.Empty
                HideControls(DisplayMode.None)
            ' Unlike the person case, HideControls sits inside the If. Switching between
            ' SpecificGroup and ModelWorkflowRoleGroup therefore leaves every control untouched.
            Case PublisherType.ModelWorkflowRoleGroup, PublisherType.SpecificGroup
                If ((_OldPublisherType <> PublisherType.SpecificGroup) AndAlso (_OldPublisherType <> PublisherType.ModelWorkflowRoleGroup)) Then
                    Me.UserGroupControl.Clear()
                    Me.UserGroupControl.Visible = True
                    Me.PublishedByLabelX.Text = Fundamentals.Label.GetLabel("@General_SelectUserGroup")
                    HideControls(DisplayMode.UserGroupSelector)
                End If
            ' Each selection of this type rebuilds the list, which drops the previous field
            ' choice.
            Case PublisherType.ModelWorkflowField
                FillPublishedByWithPickerList(PublisherType)
            Case PublisherType.ModelWorkflowEmailAddress
                HideControls(DisplayMode.TextBox)
            Case PublisherType.InitiatorSupervisor
                FillPublishedByWithPickerList(PublisherType)
            Case PublisherType.None
                HideControls(DisplayMode.None)
            Case Else
                ' Any PublisherType value not handled above stops here with an exception.
                Throw New NotImplementedException("{0} enum value is not supported yet")
        End Select
        ' The new type is stored only after the controls are rearranged, so the next change
        ' compares against it. Listeners are notified last.
        _OldPublisherType = Me.PublisherType
        RaiseEvent ValueChanged(Me)
    End Sub

    ''' <summary>
    ''' Fills PublishedByComboBoxEx with metafields for the given type and shows it.
    ''' HideControls(Picker) runs last because Picker mode is the only mode that skips clearing this
    ''' combo box.
    ''' </summary>
    Private Sub FillPublishedByWithPickerList(ByVal publisherType As PublisherType)
        ' When the PublisherType publisherType then fill the PublishedByComboBoxEx with a list of names.
        Me.PublishedByComboBoxEx.Items.Clear()
        Me.PublishedByComboBoxEx.ValueMember = "Value"
        Me.PublishedByComboBoxEx.DisplayMember = "Display"

        ' The list comes from a per-type cache. Types without a picker list make
        ' GetMetafieldPickerList throw.
        For Each metafield As Field In Me.GetMetafieldPickerList(publisherType)
            Me.PublishedByComboBoxEx.Items.Add(New PublisherFromFieldComboBoxItem(metafield))
        Next

        Me.PublishedByComboBoxEx.Visible = True
        Me.PublishedByLabelX.Text = Fundamentals.Label.GetLabel("@General_SelectMetafield")
        HideControls(DisplayMode.Picker)
    End Sub

    <System.ComponentModel.Browsable(False), Xml.Serialization.XmlIgnore()>
    Public Property LabelText() As String
        Get
            Return Me.PublishedByTypeLabelX.Text
        End Get
        Set(ByVal Value As String)
            Me.PublishedByTypeLabelX.Text = Value
        End Set
    End Property

    Public Property PublisherType As PublisherType
        Get
            ' Reads the Value of the selected type item. The type combo box must already be filled
            ' and have a selection.
            Return DirectCast(Me.PublishedByTypeComboBoxEx.SelectedItem, PublisherTypeComboBoxItem).Value
        End Get
        Private Set(value As PublisherType)
            ' Find the corressponding combobox item of actual Value
            Dim ComboItem As PublisherTypeComboBoxItem = Nothing
            ' Searches for the item whose Value equals the requested type. The loop stops at the
            ' first match.
            For Each ComboBoxItem As PublisherTypeComboBoxItem In Me.PublishedByTypeComboBoxEx.Items
                If ComboBoxItem.Value = value Then
                    ComboItem = ComboBoxItem
                    Exit For
                End If
            Next

            ' In case nothing found, the use First combobox item
            ComboItem = If(ComboItem, DirectCast(Me.PublishedByTypeComboBoxEx.Items(0), PublisherTypeComboBoxItem))

            ' When no item matched, the first item is used, so the combo box must hold at least
            ' one item. Assigning SelectedItem fires SelectedIndexChanged when the selection
            ' really changes, which switches the input controls before any identifier is applied.
            Me.PublishedByTypeComboBoxEx.SelectedItem = ComboItem
        End Set
    End Property

    Public Property PublisherIdentifier As String
        Get
            ' Each type group reads its identifier from its own control. User and group pickers
            ' give their id as text, picker-based types give the selected field name, email gives
            ' the text box content, None gives an empty string, and types that need no identifier
            ' give Nothing.
            Select Case PublisherType
                Case PublisherType.SpecificPerson, PublisherType.ModelWorkflowRole
                    Return Me.UserPickerControl.UserId.ToString

                Case [PublisherType].PreviousWorkflowReciever, [PublisherType].PreviousWorkflowRecieverFromIgnoreInitiators, [PublisherType].ModelWorkflowField, [PublisherType].InitiatorSupervisor
                    ' Get the selected value
                    If (Me.PublishedByComboBoxEx.SelectedItem IsNot Nothing) Then
                        Return DirectCast(Me.PublishedByComboBoxEx.SelectedItem, PublisherFromFieldComboBoxItem).Value
                    Else
                        Return Nothing
                    End If

                Case PublisherType.Empty, PublisherType.Initiator, PublisherType.PreviousWorkflowInitiator, PublisherType.Previous, PublisherType.SupervisorOfPreviousWorkflowInitiator
                    Return Nothing
                Case PublisherType.SpecificGroup, [PublisherType].ModelWorkflowRoleGroup
                    Return UserGroupControl.UserGroupId.ToString
                Case [PublisherType].ModelWorkflowEmailAddress
                    ' Text with content is trimmed, so padded input such as "  x  " becomes "x".
                    ' Nothing or an empty text is returned unchanged.
                    If Not String.IsNullOrEmpty(Me.EmailTextBoxX.Text) Then
                        Return Me.EmailTextBoxX.Text.Trim()
                    Else
                        Return Me.EmailTextBoxX.Text()
                    End If

                Case PublisherType.None
                    Return String.Empty

                Case Else
                    Throw New NotImplementedException("{0} enum value is not supported yet")
            End Select
        End Get
        Private Set(ByVal value As String)
            ' Dispatches on the current type, so PublisherType must be set first, as
            ' SetPublisherInformation does.
            Select Case PublisherType
                Case PublisherType.SpecificPerson, PublisherType.ModelWorkflowRole
                    Dim userId As Integer
                    ' "42" sets UserId to 42. Text that does not parse leaves the picker
                    ' unchanged.
                    If Integer.TryParse(value, userId) Then
                        Me.UserPickerControl.UserId = userId
                        Exit Select
                    End If
                Case [PublisherType].PreviousWorkflowReciever, [PublisherType].PreviousWorkflowRecieverFromIgnoreInitiators, [PublisherType].ModelWorkflowField, [PublisherType].InitiatorSupervisor
                    Dim SelectedItem As PublisherFromFieldComboBoxItem = Nothing
                    ' Matches on field name using the file's text comparison, so "Status" and
                    ' "status" are equal. With no match, the first list item is chosen, which
                    ' needs a non-empty list.
                    For Each ComboBoxItem As PublisherFromFieldComboBoxItem In Me.PublishedByComboBoxEx.Items
                        If ComboBoxItem.Value = value Then
                            SelectedItem = ComboBoxItem
                            Exit For
                        End If
                    Next

                    SelectedItem = If(SelectedItem, DirectCast(Me.PublishedByComboBoxEx.Items(0), PublisherFromFieldComboBoxItem))

                    Me.PublishedByComboBoxEx.SelectedItem = SelectedItem
                    Exit Select

                Case PublisherType.SpecificGroup, [PublisherType].ModelWorkflowRoleGroup
                    Dim userGroupId As Integer
                    ' Text that does not parse as an integer leaves the group control unchanged.
                    If Integer.TryParse(value, userGroupId) Then
                        UserGroupControl.UserGroupId = userGroupId
                        Exit Select
                    End If
                Case [PublisherType].ModelWorkflowEmailAddress
                    Me.EmailTextBoxX.Text = value
                Case PublisherType.None
                    Me.EmailTextBoxX.Text = String.Empty
                ' These types carry no identifier, so the given value is ignored.
                Case PublisherType.Empty, PublisherType.Initiator, PublisherType.PreviousWorkflowInitiator, PublisherType.Previous, PublisherType.SupervisorOfPreviousWorkflowInitiator
                Case Else
                    Throw New NotImplementedException("{0} enum value is not supported yet")
            End Select
        End Set
    End Property

    Public ReadOnly Property PublisherDisplayName As String
        Get
            ' Mirrors the PublisherIdentifier getter but returns the text a user sees: a user or
            ' group display name, the field's DisplayName, or the trimmed email text.
            Select Case PublisherType
                Case PublisherType.SpecificPerson, PublisherType.ModelWorkflowRole
                    Return UserPickerControl.UserDisplayName

                Case [PublisherType].PreviousWorkflowReciever, [PublisherType].PreviousWorkflowRecieverFromIgnoreInitiators, [PublisherType].ModelWorkflowField, [PublisherType].InitiatorSupervisor
                    ' Reads the selected field item directly and expects a selection to exist.
                    Return DirectCast(Me.PublishedByComboBoxEx.SelectedItem, PublisherFromFieldComboBoxItem).Display

                Case PublisherType.Empty, PublisherType.Initiator, PublisherType.PreviousWorkflowInitiator, PublisherType.Previous, PublisherType.SupervisorOfPreviousWorkflowInitiator
                    Return Nothing
                Case PublisherType.SpecificGroup, [PublisherType].ModelWorkflowRoleGroup
                    Return UserGroupControl.UserGroupDisplayName
                Case [PublisherType].ModelWorkflowEmailAddress
                    If Not String.IsNullOrEmpty(Me.EmailTextBoxX.Text) Then
                        Return Me.EmailTextBoxX.Text.Trim()
                    Else
                        Return Me.EmailTextBoxX.Text()
                    End If
                Case PublisherType.None
                    Return String.Empty
                Case Else
                    Throw New NotImplementedException("{0} enum value is not supported yet")
            End Select
        End Get

    End Property
    ''' <summary>Property holding a list of allowed types within the selector</summary>
    ''' <value>A list of publisher types to be set within the object's collection</value>
    <Xml.Serialization.XmlIgnore()>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public Property AllowedTypes As System.Collections.Generic.List(Of PublisherType)
        Get
            ' Created on first read, so the getter never returns Nothing, even after Nothing was
            ' assigned through the setter.
            If _AllowedTypes Is Nothing Then
                _AllowedTypes = New System.Collections.Generic.List(Of PublisherType)
            End If

            Return _AllowedTypes
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of PublisherType))
            _AllowedTypes = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore(), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public Property PublisherSelectorMode As PublisherSelectorMode
        Get
            Return _PublisherSelectorMode
        End Get
        Set(ByVal value As PublisherSelectorMode)
            ' The combo box is rebuilt right away for the new mode. The flag is set afterwards so
            ' Load will not rebuild it again.
            _PublisherSelectorMode = value
            Me.FillPublishedByTypeComboBoxEx()
            _IsPublisherSelectorModeSet = True
        End Set
    End Property

    Public Property TypeOpenParentForm As OpenFormMode
        Get
            Return _TypeOpenParentForm
        End Get
        Set(value As OpenFormMode)
            _TypeOpenParentForm = value
            ' Kept in step with the group control, just as the constructor does with the initial
            ' value.
            UserGroupControl.TypeOpenParentForm = value
        End Set
    End Property


#Region "UserPickerControl"

    Public Property UserShouldHavePrimaryEmail As Boolean
        Get
            ' Passes through to the user picker.
            Return Me.UserPickerControl.UserShouldHavePrimaryEmail
        End Get
        Set(ByVal value As Boolean)
            Me.UserPickerControl.UserShouldHavePrimaryEmail = value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Read only when FillPublishedByTypeComboBoxEx builds the fallback list from all enum values.
    ''' It must therefore be set before that fill runs, on Load or in the mode setter.
    ''' </summary>
    Private _AllowNoneItem As Boolean = False
    ''' <summary>
    ''' Property to allow none publisher item in the list.
    ''' </summary>
    ''' <remarks>A PublisherType.None type will be added to the list.</remarks>
    Public Property AllowNoneItem As Boolean
        Get
            Return _AllowNoneItem
        End Get
        Set(ByVal value As Boolean)
            _AllowNoneItem = value
        End Set
    End Property

    Public Sub SetPublisherInformation(ByVal publisherType As PublisherType, ByVal publisherIdentifier As String)
        ' The type is set first: its setter switches the inputs, and the identifier setter then
        ' dispatches on the new type.
        Me.PublisherType = publisherType
        Me.PublisherIdentifier = publisherIdentifier
    End Sub

    Private Sub FillPublishedByTypeComboBoxEx()
        Me.PublishedByTypeComboBoxEx.Items.Clear()
        Me.PublishedByTypeComboBoxEx.ValueMember = "Value"
        Me.PublishedByTypeComboBoxEx.DisplayMember = "Display"

        ' A non-empty list for the mode replaces AllowedTypes entirely, discarding any list a
        ' caller assigned.
        Dim allowedTypesResult As PublisherType() = GetAllowedTypesByPublisherSelectorMode(Me.PublisherSelectorMode)

        If allowedTypesResult.Length > 0 Then
            AllowedTypes = New List(Of PublisherType)(allowedTypesResult)
        Else
            ' The fallback list is built only when AllowedTypes is empty, so a list assigned by a
            ' caller is used when the mode gives nothing.
            If AllowedTypes.Count = 0 Then

                For Each pubType As Integer In System.Enum.GetValues(GetType(PublisherType))
                    ' Includes every enum value except Empty. The value 0 is included only when
                    ' AllowNoneItem is True. For example, with AllowNoneItem False the member with
                    ' value 0 is left out.
                    If ((pubType <> 0) Or AllowNoneItem) AndAlso pubType <> PublisherType.Empty Then
                        AllowedTypes.Add(DirectCast(pubType, PublisherType))
                    End If
                Next

            End If
        End If


        ' Items appear in AllowedTypes order. Nothing is selected here.
        For Each type In AllowedTypes
            PublishedByTypeComboBoxEx.Items.Add(New PublisherTypeComboBoxItem(type))
        Next

    End Sub

    Private Sub HideControls(ByVal DisplayMode As PublisherSelector.DisplayMode)

        ' Every mode except Picker resets the selection, removes the items and hides the metafield
        ' combo box, so a stale field cannot feed PublisherIdentifier.
        If DisplayMode <> PublisherSelector.DisplayMode.Picker Then
            PublishedByComboBoxEx.SelectedValue = Nothing
            PublishedByComboBoxEx.SelectedText = ""
            PublishedByComboBoxEx.SelectedItem = Nothing
            PublishedByComboBoxEx.Items.Clear()
            PublishedByComboBoxEx.Visible = False
        End If

        ' The caption is shown only for Picker, UserSelector and UserGroupSelector.
        PublishedByLabelX.Visible = ((DisplayMode <> PublisherSelector.DisplayMode.None) AndAlso (DisplayMode <> PublisherSelector.DisplayMode.TextBox))

        ' Each input other than the one named by the mode is both hidden and cleared, so switching
        ' away from a type discards what was entered for it.
        If DisplayMode <> PublisherSelector.DisplayMode.UserSelector Then
            UserPickerControl.Visible = False
            UserPickerControl.Clear()
        End If
        If DisplayMode <> PublisherSelector.DisplayMode.UserGroupSelector Then
            UserGroupControl.Visible = False
            UserGroupControl.Clear()
        End If

        If DisplayMode <> PublisherSelector.DisplayMode.TextBox Then
            EmailTextBoxX.Visible = False
            EmailTextBoxX.Clear()
        Else
            EmailTextBoxX.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Lockal variable _Users.
    ''' </summary>
    Private _Users As GartaNiaObjectList(Of User)
    ''' <summary>
    ''' Get a list of Users for local variables. If _Users is Nothing then alle users form the current company will be loaded. 
    ''' </summary>
    ''' <returns>
    ''' A list of Users. If _Users is not Nothing then _Users will be returned otherwise alle users form the current compnay will be loaded and returned.
    ''' </returns>
    Private Function GetUserList() As GartaNiaObjectList(Of User)
        ' Users are loaded once per control instance through the application provider, and later
        ' calls reuse that list.
        If _Users Is Nothing Then
            _Users = User.LoadAll(My.Application.Provider)
        End If
        Return _Users
    End Function

    ''' <summary>
    ''' Caches one metafield list per PublisherType for the lifetime of the control.
    ''' </summary>
    Private _PickerListDictionary As New Dictionary(Of PublisherType, GartaNiaObjectList(Of Field))

    Private Function GetMetafieldPickerList(ByVal publisherType As PublisherType) As GartaNiaObjectList(Of Field)
        ' Only the first request for a type loads its list. Receiver types load Contact fields,
        ' InitiatorSupervisor loads Text fields, ModelWorkflowField loads Picker fields, and any
        ' other type throws.
        If Not _PickerListDictionary.ContainsKey(publisherType) Then
            Select Case publisherType
                Case [PublisherType].PreviousWorkflowReciever, [PublisherType].PreviousWorkflowRecieverFromIgnoreInitiators
                    _PickerListDictionary.Add(publisherType, Field.LoadByType(My.Application.Provider, GartaNia.Fundamentals.Enums.Designer.BaseFieldType.Contact))
                Case [PublisherType].InitiatorSupervisor
                    _PickerListDictionary.Add(publisherType, Field.LoadByType(My.Application.Provider, GartaNia.Fundamentals.Enums.Designer.BaseFieldType.Text))
                Case [PublisherType].ModelWorkflowField
                    _PickerListDictionary.Add(publisherType, Field.LoadByType(My.Application.Provider, GartaNia.Fundamentals.Enums.Designer.BaseFieldType.Picker))
                Case Else
                    Throw New NotImplementedException(String.Concat(publisherType.ToString(), " does not supported picker list"))
            End Select
        End If

        Return _PickerListDictionary(publisherType)

    End Function

    Public ReadOnly Property IsValid() As Boolean
        Get
            ' Cleared on each read, so ErrorMessage only describes the latest check.
            Me.ErrorMessage = Nothing
            Select Case PublisherType
                Case PublisherType.SpecificPerson, PublisherType.SpecificGroup, PublisherType.ModelWorkflowRoleGroup, PublisherType.ModelWorkflowRole
                    Dim userId As Integer
                    ' Person and group types need a positive integer id. "0" gives False. Text
                    ' that does not parse falls through to the final Return False.
                    If Integer.TryParse(PublisherIdentifier, userId) Then
                        Return (userId > 0)
                    End If

                Case [PublisherType].PreviousWorkflowRecieverFromIgnoreInitiators, [PublisherType].PreviousWorkflowReciever, PublisherType.ModelWorkflowField, PublisherType.InitiatorSupervisor
                    ' Valid only when a field is selected, because the getter returns Nothing
                    ' without a selection.
                    Return (Not String.IsNullOrEmpty(Me.PublisherIdentifier))

                Case [PublisherType].SupervisorOfPreviousWorkflowInitiator, [PublisherType].Initiator, [PublisherType].PreviousWorkflowInitiator, [PublisherType].Previous, [PublisherType].Empty
                    Return True

                Case [PublisherType].ModelWorkflowEmailAddress
                    ' The identifier is checked as a list of addresses separated by semicolons. On
                    ' failure a label text is stored in ErrorMessage.
                    If Fundamentals.Constants.Web.IsValidEmailList(PublisherIdentifier, ";"c) Then
                        Return True
                    Else
                        ErrorMessage = Fundamentals.Label.GetLabel("@General_EmailWrongFormat")
                        Return False
                    End If
                Case PublisherType.None
                    Return True

                Case Else
                    Throw New NotImplementedException("{0} enum value is not supported yet")
            End Select

            ' Reached only when a person or group identifier does not parse as an integer.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Both typing in the email box and choosing a metafield pass the change on as ValueChanged.
    ''' </summary>
    Private Sub EmailTextBoxX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EmailTextBoxX.TextChanged, PublishedByComboBoxEx.SelectedIndexChanged
        RaiseEvent ValueChanged(Me)
    End Sub

    ''' <summary>
    ''' Changes in the user picker or the group picker are forwarded the same way, so listeners need
    ''' only one event.
    ''' </summary>
    Private Sub UserGroupControl_ValueChanged() Handles UserGroupControl.ValueChanged, UserPickerControl.ValueChanged
        RaiseEvent ValueChanged(Me)
    End Sub

End Class
End Namespace
