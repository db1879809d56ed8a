' A dialog that edits one PublisherInformation object: the publisher, a substitutions flag, the
' recipient language and a separate error publisher. The constructor keeps the object, and Load
' fills the labels and language list, copies the object's values into the two selector controls,
' wires their ValueChanged events and runs ValueChanged once. Changes in either selector
' revalidate the form, and after loading a change of the main selector also resets the language.
' OK validates again, writes the selectors' values and the chosen culture back into the same
' object and closes with DialogResult.OK. Option Compare Text makes the culture string matching in
' GetLanguageByCultureString case-insensitive.
Option Compare Text

Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow.Activity
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports GartaNia.SharedControls.UserInterface.Controls
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Localization

Public Class PublisherSelectorForm : Inherits FormWithValidation
    ''' <summary>
    ''' Set only by the FormText setter, so FillLabels keeps a caller-supplied title instead of the
    ''' default one.
    ''' </summary>
    Private _IsFormTextSet As Boolean = False
    ''' <summary>
    ''' Stays False until the end of Load, so the initial ValueChanged call there does not replace
    ''' the stored language with a computed default.
    ''' </summary>
    Private FormLoaded As Boolean = False
    Private _DocumentPublisherInformation As PublisherInformation
    Public Sub New(Optional ByVal documentPublisherInformation As PublisherInformation = Nothing)

        ' Dette kald er påkrævet af designeren.
        InitializeComponent()

        ' Tilføj evt. initialisering efter InitializeComponent().
        Me._DocumentPublisherInformation = documentPublisherInformation
        ' The error selector may be left at "none", unlike the main selector.
        Me.ErrorPublisherSelector.AllowNoneItem = True
    End Sub

    Private Sub PublishDocumentServiceUserSelectorForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The list must be filled before SelectEmailLanguageById runs, or no item can be matched.
        FillLabels()
        FillEmailLanguagesSelector()

        ' Reading the property here creates a default User-type object when the constructor got
        ' Nothing.
        Me.PublisherSelector.SetPublisherInformation(DocumentPublisherInformation.PublisherType, DocumentPublisherInformation.PublisherIdentifier)
        Me.SubstitutionsCheckBoxX.Checked = DocumentPublisherInformation.Substitutions

        Me.ErrorPublisherSelector.SetPublisherInformation(DocumentPublisherInformation.ErrorPublisherInformation.PublisherType, DocumentPublisherInformation.ErrorPublisherInformation.PublisherIdentifier)

        ' The enum value is compared with each item's cpb number; an unknown culture falls back to
        ' English, and if nothing matches, the first item chosen by FillEmailLanguagesSelector
        ' stays selected.
        Me.SelectEmailLanguageById(GetLanguageByCultureString(DocumentPublisherInformation.PublisherCultureString))
        AddHandler Me.PublisherSelector.ValueChanged, AddressOf Me.ValueChanged
        AddHandler Me.ErrorPublisherSelector.ValueChanged, AddressOf Me.ErrorValueChanged
        ' Sets the substitutions visibility and runs a first validation; FormLoaded is still
        ' False, so the language is left as loaded.
        ValueChanged(Me.PublisherSelector)

        ' PublisherSelectorMode has to be set before the form loads for this and the label choice
        ' in FillLabels to apply.
        If (Me.PublisherSelectorMode = PublisherSelectorMode.Publisher) Then
            Me.LanguageSelector.Visible = False
            Me.LanguageSelectorLabelX.Visible = False

            Me.InfoLabelX.Visible = True
            Me.InfoPictureBox.Visible = True

        End If

        Me.FormLoaded = True

    End Sub

    Public Sub ValueChanged(ByVal selector As PublisherSelector)
        ' The substitutions controls are only shown for an e-mail address publisher.
        If (selector.PublisherType = PublisherType.EmailAddress) Then
            Me.SubstitutionsCheckBoxX.Visible = True
            Me.SubstitutionsLabelX.Visible = True
        Else
            Me.SubstitutionsCheckBoxX.Visible = False
            Me.SubstitutionsLabelX.Visible = False
        End If
        Me.ValidateAll(False)

        If (Me.FormLoaded) Then
            ' The default language is recomputed from the main selector, whichever selector raised
            ' the event.
            SetEmailDefaultLanguage(selector)
        End If
    End Sub

    Public Sub ErrorValueChanged(ByVal selector As PublisherSelector)
        Me.ValidateAll(False)
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButtonX.Click

        Me.ValidateAll(True)
        If (Me.IsValidated) Then
            ' The same culture string is stored for both the publisher and the error publisher.
            Dim cultureString As String = Fundamentals.Enums.Convert.LanguageToCultureName(TryCast(Me.LanguageSelector.SelectedItem, ItemLanguage).Language.cpb)

            ' The result goes into the object held by the form, which the caller reads back
            ' through DocumentPublisherInformation.
            Me._DocumentPublisherInformation.PublisherType = Me.PublisherSelector.PublisherType

            Me._DocumentPublisherInformation.SetPublisher(Me.PublisherSelector.PublisherIdentifier, Me.PublisherSelector.PublisherDisplayName, cultureString)
            Me._DocumentPublisherInformation.Substitutions = Me.SubstitutionsCheckBoxX.Checked

            If (Me._DocumentPublisherInformation.ErrorPublisherInformation Is Nothing) Then
                ' Created on demand so the error publisher values below always have a target.
                Me._DocumentPublisherInformation.ErrorPublisherInformation = New PublisherInformation()
            End If

            Me._DocumentPublisherInformation.ErrorPublisherInformation.PublisherType = Me.ErrorPublisherSelector.PublisherType
            Me._DocumentPublisherInformation.ErrorPublisherInformation.SetPublisher(Me.ErrorPublisherSelector.PublisherIdentifier, Me.ErrorPublisherSelector.PublisherDisplayName, cultureString)

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Public ReadOnly Property DocumentPublisherInformation() As PublisherInformation
        Get
            If (Me._DocumentPublisherInformation Is Nothing) Then
                ' The lazily created default is stored, so later reads and OK all work on the same
                ' instance.
                Me._DocumentPublisherInformation = New PublisherInformation(PublisherType.User, Nothing, Nothing, Nothing)
            End If
            Return Me._DocumentPublisherInformation
        End Get
    End Property

    <Xml.Serialization.XmlIgnore()>
    <System.ComponentModel.Browsable(False)>
    Public Property AllowedTypes() As List(Of PublisherType)
        Get
            Return Me.PublisherSelector.AllowedTypes
        End Get
        Set(ByVal value As List(Of PublisherType))
            Me.PublisherSelector.AllowedTypes = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
Xml.Serialization.XmlIgnore()>
    Public Property PublisherSelectorMode() As PublisherSelectorMode
        Get
            Return Me.PublisherSelector.PublisherSelectorMode
        End Get
        Set(ByVal value As PublisherSelectorMode)
            ' The getter reads only the main selector, but the setter keeps both selectors in the
            ' same mode.
            Me.PublisherSelector.PublisherSelectorMode = value
            Me.ErrorPublisherSelector.PublisherSelectorMode = value

        End Set
    End Property

    Private Sub FillLabels()
        If Not Me._IsFormTextSet Then
            Me.Text = Fundamentals.Label.GetLabel("@General_DocumentPublisherEditor")
        End If

        Me.OKButtonX.Text = Fundamentals.Label.GetLabel("@General_OK")
        Me.CancelButtonX.Text = Fundamentals.Label.GetLabel("@General_Cancel")
        Me.SubstitutionsLabelX.Text = Fundamentals.Label.GetLabel("@Workflow_Substitutions")
        Me.LanguageSelectorLabelX.Text = Fundamentals.Label.GetLabel("@Workflow_RecipientLanguage")
        Me.ErrorLabelX.Text = Fundamentals.Label.GetLabel("@Workflow_SendErrorTo")
        ' In Publisher mode the error selector caption is replaced with a different label.
        If (Me.PublisherSelectorMode = PublisherSelectorMode.Publisher) Then
            Me.ErrorLabelX.Text = Fundamentals.Label.GetLabel("@WFNorespFound")

        End If
        Me.InfoLabelX.Text = Fundamentals.Label.GetLabel("@WF_FallBack")

    End Sub

    Public Function GetLanguageByCultureString(ByVal cultureString As String) As Fundamentals.Enums.Languages
        ' Because of Option Compare Text, "DA-dk" also gives Danish; Nothing or any other culture,
        ' e.g. "de-DE", falls through to English.
        Select Case cultureString
            Case "da-DK"
                Return Fundamentals.Enums.Languages.Danish
            Case "en-US"
                Return Fundamentals.Enums.Languages.English
            Case "sv-SE"
                Return Fundamentals.Enums.Languages.Swedish
        End Select
        Return Fundamentals.Enums.Languages.English
    End Function

    Private Sub SetEmailDefaultLanguage(ByVal selector As PublisherSelector)
        ' The system default comes from an admin setting and is the starting value for every
        ' branch below.
        Dim systemDefaultLanguageId As Integer = CInt(Setting.Value.LoadById(GartaNia.Client.Common.MyApplication.Provider, Setting.SettingEnum.DefaultLanguage).ValueString(Setting.TypeSetting.AdminSetting, False))
        Dim UserId As Integer
        Dim defaultLanguageId As Integer = systemDefaultLanguageId

        'Sets the language to use DB default value if the user has selected  to use the
        'current logged in  user or current chain end user.
        If Me.PublisherSelector.PublisherType <> PublisherType.None Then

            ' For chain recipients, the logged-in user, e-mail addresses and chain end users, no
            ' concrete user is known, so the system default is kept.
            Select Case Me.PublisherSelector.PublisherType
                Case PublisherType.ChainRecipient,
                    PublisherType.LoggedInUser,
                    PublisherType.EmailAddress,
                    PublisherType.ChainEndUser
                    defaultLanguageId = systemDefaultLanguageId
                Case Else
                    UserId = 0
                    ' Any exception, for example when no user is picked, is swallowed, and the
                    ' system default stays.
                    Try
                        ' 1) An user
                        If (Me.PublisherSelector.PublisherType = PublisherType.Manager OrElse
                            Me.PublisherSelector.PublisherType = PublisherType.FirstManager) Then
                            ' For manager types the language of the selected user's manager is
                            ' used, not that of the selected user.
                            UserId = Me.PublisherSelector.UserPickerControl.SelectedUser.Manager.UserId
                        Else
                            UserId = Me.PublisherSelector.UserPickerControl.SelectedUser.UserId
                        End If

                        ' A user id of 0 keeps the system default.
                        If UserId > 0 Then
                            defaultLanguageId = User.LoadById(GartaNia.Client.Common.MyApplication.Provider, UserId, False, False).Language
                        End If

                    Catch ex As Exception
                    End Try
            End Select
        End If

        Me.SelectEmailLanguageById(defaultLanguageId)
    End Sub

    Private Sub SelectEmailLanguageById(ByVal LanguageID As Integer)
        ' The counter runs from 1, so each index is shifted by one; the first item whose cpb
        ' matches is selected and the search stops.
        For AddCounter As Integer = 1 To Me.LanguageSelector.Items.Count
            If TryCast(Me.LanguageSelector.Items(AddCounter - 1), ItemLanguage).Language.cpb = LanguageID Then
                Me.LanguageSelector.SelectedIndex = AddCounter - 1
                Exit For
            End If
        Next
    End Sub

    Private Sub FillEmailLanguagesSelector()
        Me.LanguageSelector.Items.Clear()
        Dim languages As GartaNiaObjectList(Of Language) = New GartaNiaObjectList(Of Language)
        Dim allLanguages As GartaNiaObjectList(Of Language) = Fundamentals.Model.Localization.Language.LoadAll(My.Application.Provider, False)
        ' The current user's language is put first so it becomes the default selection at index 0.
        Dim userLanguage As Fundamentals.Enums.Languages = Gartania.CacheHelperFunctions.UserCache.UserCache_LoadById(My.Application.Provider, My.Application.Provider.UserId).Language
        For Each Lang As Language In allLanguages
            ' Exit For adds the user's language at most once, and the second loop skips every
            ' entry with that cpb. With Danish, English and Swedish loaded and an English user,
            ' the order becomes English, Danish, Swedish.
            If Lang.cpb = userLanguage Then
                languages.Add(Lang)
                Exit For
            End If
        Next

        For Each Lang As Language In allLanguages
            If Lang.cpb <> userLanguage Then
                languages.Add(Lang)
            End If
        Next

        For Each Lang As Language In languages
            Dim NewLanguageItem As New ItemLanguage(Lang)
            Me.LanguageSelector.Items.Add(NewLanguageItem)
        Next

        If Me.LanguageSelector.Items.Count > 0 Then Me.LanguageSelector.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Wraps a Language so the selector list shows its localized display name through ToString.
    ''' </summary>
    Private Class ItemLanguage
        Private _Language As Language

        Public Sub New(ByVal Language As Language)
            Me._Language = Language
        End Sub

        Public ReadOnly Property Language() As Language
            Get
                Return Me._Language
            End Get
        End Property

        Public Overrides Function ToString() As String
            If Not Me.Language Is Nothing Then
                Return Fundamentals.Label.GetLabel(Me.Language.DisplayName)
            Else
                Return String.Empty
            End If
        End Function
    End Class

    Protected Overrides Sub BeforeCustomValidating()
        MyBase.BeforeCustomValidating()
        ' Clears earlier error markers so only the current validation pass's errors remain.
        Me.ErrorProvider1.Clear()
    End Sub

    Protected Overrides Sub AfterCustomValidating()
        MyBase.AfterCustomValidating()
        ' The OK button is only enabled while the form validates.
        Me.OKButtonX.Enabled = Me.IsValidated
    End Sub

    Protected Overrides Sub CustomValidating()
        MyBase.CustomValidating()
        ' The selector's own error message is preferred; otherwise a "not specified" label built
        ' with PublisherName is shown.
        If Not Me.PublisherSelector.IsValid Then
            If String.IsNullOrEmpty(Me.PublisherSelector.ErrorMessage) Then
                Me.ErrorProvider1.SetError(Me.PublisherSelector, Fundamentals.Label.GetLabel("@General_NotSpecified", Me.PublisherName))
            Else
                Me.ErrorProvider1.SetError(Me.PublisherSelector, Me.PublisherSelector.ErrorMessage)
            End If

            Me.IsValidated = False
        End If

        ' The error publisher is only checked when substitutions is ticked, even though that box
        ' is hidden for non e-mail publishers.
        If Me.SubstitutionsCheckBoxX.Checked Then
            If Not Me.ErrorPublisherSelector.IsValid Then
                If String.IsNullOrEmpty(Me.ErrorPublisherSelector.ErrorMessage) Then
                    Me.ErrorProvider1.SetError(Me.ErrorPublisherSelector, Fundamentals.Label.GetLabel("@General_NotSpecified", Me.PublisherName))
                Else
                    Me.ErrorProvider1.SetError(Me.ErrorPublisherSelector, Me.ErrorPublisherSelector.ErrorMessage)
                End If

                Me.IsValidated = False
            End If
        End If

    End Sub

    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
Xml.Serialization.XmlIgnore()>
    Public Property FormText() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
            ' Marks the title as set so FillLabels will not overwrite it at load.
            Me._IsFormTextSet = True
        End Set
    End Property

    Dim _PublisherName As String
    <System.ComponentModel.Browsable(False)>
    <Xml.Serialization.XmlIgnore()>
    Public Property PublisherName As String
        Get
            Return Me._PublisherName
        End Get
        Set(value As String)
            Me._PublisherName = value
            ' Both selector captions are built from fixed labels; the new name itself is only used
            ' in the validation messages.
            Me.PublisherSelector.LabelText = Fundamentals.Label.GetLabel("@ExternalPublish_GetAs", Fundamentals.Label.GetLabel("@workflow_responsiblelowcase"))
            Me.ErrorPublisherSelector.LabelText = Fundamentals.Label.GetLabel("@ExternalPublish_GetAs", Fundamentals.Label.GetLabel("@workflow_responsiblelowcase"))

        End Set
    End Property
End Class
