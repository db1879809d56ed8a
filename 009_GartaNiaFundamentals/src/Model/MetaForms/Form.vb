' Holds one designed form's metadata and offers static entry points that check their arguments and
' pass loading, saving, deletion and attachment work to provider.MetaForms_Form. Instances come
' from Create, from the data layer through the Friend constructors, or from FromXml, which reads
' back the same attribute names that ToXml writes. Versions, custom fields and attached forms are
' loaded lazily through the instance's Provider on first read, keyed by FormId, so FormId should
' be set before those getters run. For forms not in the new design, FromXml derives the journal
' item by scanning the XAML. LoadAllXamlControlsByFormId also parses the XAML, into a dictionary
' of its controls keyed by field alias or label.
Imports System.IO
Imports System.Xml
Imports System.Text
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.Users
Imports System.Globalization
Imports GartaNia.Fundamentals.Enums.Security

Namespace Model.MetaForms
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This class represents form.
    ''' This class is only responsible for containing the form info.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Class Form
        Inherits GartaNia.Fundamentals.Model.GartaNiaObject

        ''' <summary>
        ''' Sort order handed unchanged to the provider's list loaders; the optional sortType
        ''' parameters of LoadByParentId, LoadByType, LoadByTypeWithTitle and LoadByMainFormId
        ''' default to ByName.
        ''' </summary>
        Public Enum SortType As Integer
            ById = 0
            ByName = 1
            ' Further members that callers use, numbered after the last value in order of first use.
            Title = 2
        End Enum

#Region "CREATION METHODS"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Creates a new instance of class. 
        ''' </summary>
        ''' <param name="provider">A provider Object used to access data source.</param>
        ''' -----------------------------------------------------------------------------
        Public Shared Function Create(ByVal provider As Provider, ByVal type As FormType) As Form
            ' Only the provider is checked; the new form has FormId 0, so IsNewObject is True
            ' until Save assigns an id.
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return New Form(provider, type)
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Loads all forms related to runtime control MF_Rule control according to the provided Id.
        ''' </summary>
        ''' <param name="provider">A provider Object used to access data source.</param>
        ''' <param name="ruleId">The Id of UI rule.</param>
        ''' <returns>List of Form.</returns>
        ''' -----------------------------------------------------------------------------
        Public Shared Function LoadByRuntimeMFRuleId(ByVal provider As Provider, ByVal ruleId As Integer) As GartaNiaObjectList(Of Form)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' Returns whatever list the data layer builds; no filtering or sorting happens here.
            Return provider.MetaForms_Form.LoadByRuntimeMFRuleId(ruleId)
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Loads Form according to the provided Id.
        ''' </summary>
        ''' <param name="provider">A provider Object used to access data source.</param>
        ''' <param name="formId">The Id of the form.</param>
        ''' <returns>Form.</returns>
        ''' -----------------------------------------------------------------------------
        Public Shared Function LoadById(ByVal provider As Provider, ByVal formId As Integer) As Form
            ' An id of 0 means no form and returns Nothing before the provider is checked, so
            ' LoadById(Nothing, 0) does not throw; only after that are a missing provider and
            ' negative ids rejected.
            If formId = 0 Then
                Return Nothing
            End If

            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Reached only for negative ids, since 0 has already returned; for example -3 throws
            ' here, with the value carried in the exception.
            If formId <= 0 Then Throw New ArgumentOutOfRangeException("formId", formId, "The parameter has the value of 0 or below")

            Return provider.MetaForms_Form.LoadByFormId(formId)
        End Function

        ''' <summary>
        ''' Type has a Friend setter, so code outside the assembly cannot change it after
        ''' construction; this constructor is how Create fixes it.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider, ByVal type As FormType)
            MyBase.New(provider)
            Me.Type = type
        End Sub
        ''' <summary>
        ''' Leaves Type at its default enum value; FromXml uses this constructor and assigns Type
        ''' from the XML afterwards.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Loads all forms in the new design.
        ''' </summary>
        ''' <param name="provider">A provider Object used to access data source.</param>
        ''' <returns>List of Form.</returns>
        ''' -----------------------------------------------------------------------------
        Public Shared Function LoadAllNewDesign(ByVal provider As Provider) As GartaNiaObjectList(Of Form)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.MetaForms_Form.LoadAllNewDesign()
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Loads Form according to the provided formId and versionId.
        ''' </summary>
        ''' <param name="provider">A provider Object used to access data source.</param>
        ''' <param name="formId">The Id of the form.</param>
        ''' <returns>Form.</returns>
        ''' -----------------------------------------------------------------------------
        Public Shared Function LoadByIdVersion(ByVal provider As Provider, ByVal formId As Integer, ByVal versionId As Integer) As Form
            ' Either id being 0 returns Nothing before any other check, so a missing provider is
            ' not reported in that case; negative values then throw ArgumentOutOfRangeException
            ' naming the offending parameter.
            If formId = 0 Then
                Return Nothing
            End If
            If versionId = 0 Then
                Return Nothing
            End If

            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            If formId <= 0 Then Throw New ArgumentOutOfRangeException("formId", formId, "The parameter has the value of 0 or below")
            If versionId <= 0 Then Throw New ArgumentOutOfRangeException("versionId", versionId, "The parameter has the value of 0 or below")

            Return provider.MetaForms_Form.LoadByFormIdVersionId(formId, versionId)
        End Function

#End Region
#Region "CLASS PROPERTIES"

        ''' <summary>
        ''' Design XAML of the form; FromXml assigns it before GetJournalItemFromXaml parses it for
        ''' the Journal element, and LoadAllXamlControlsByFormId parses it into tab controls.
        ''' </summary>
        Private _Xaml As String
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' (Design)Xaml of the form.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property Xaml() As String
            Get
                Return _Xaml
            End Get
            Set(ByVal value As String)
                _Xaml = value
            End Set
        End Property

        ''' <summary>
        ''' 0 marks an unsaved form: IsNewObject, CustomFields, InUse and TranslatedLabel branch on
        ''' it, and Save writes a positive id back here.
        ''' </summary>
        Private _FormId As Integer
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' The id of the form.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property FormId() As Integer
            Get
                Return _FormId
            End Get
            Set(ByVal value As Integer)
                _FormId = value
            End Set
        End Property

        Private _Type As FormType
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' The type of the form.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property Type() As FormType
            Get
                Return _Type
            End Get
            Friend Set(ByVal value As FormType)
                _Type = value
            End Set
        End Property

        ''' <summary>
        ''' Maps each listed form type to its icon; ClientForm uses the generic Form image, and
        ''' every unlisted type falls to Images.None.
        ''' </summary>
        Public ReadOnly Property Image() As Enums.Images
            Get
                Select Case Type
                    Case FormType.ActionPlan
                        Return Enums.Images.ActionPlan
                    Case FormType.Share
                        Return Enums.Images.Share
                    Case FormType.Attachments
                        Return Enums.Images.Attachments
                    Case FormType.Folder
                        Return Enums.Images.Folder
                    Case FormType.Contact
                        Return Enums.Images.Contact
                    Case FormType.Location
                        Return Enums.Images.Location
                    Case FormType.WorkflowDefinition
                        Return Enums.Images.WorkflowDefinition
                    Case FormType.ClientForm
                        Return Enums.Images.Form
                    Case FormType.Report
                        Return Enums.Images.Report
                    Case Else
                        Return Enums.Images.None
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Defaults to NoAction; FromXml keeps this default when the formKind attribute is absent,
        ''' and IsDefaultForVirtualContact requires this value.
        ''' </summary>
        Private _FormKind As FormKind = FormKind.NoAction
        Public Property FormKind() As FormKind
            Get
                Return _FormKind
            End Get
            Set(value As FormKind)
                _FormKind = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to NoAction and, like FormKind, is overwritten by FromXml only when a formUsage
        ''' attribute exists.
        ''' </summary>
        Private _FormUsage As FormUsage = FormUsage.NoAction
        Public Property FormUsage() As FormUsage
            Get
                Return _FormUsage
            End Get
            Set(value As FormUsage)
                _FormUsage = value
            End Set
        End Property

        ''' <summary>
        ''' The setter below does not enforce this length; the constant is only published.
        ''' </summary>
        Public Const NameMaxLength As Integer = 50
        Private _Name As String = String.Empty
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Name of the form.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        ''' <summary>
        ''' As with Name, the Label setter accepts any length.
        ''' </summary>
        Public Const LabelMaxLength As Integer = 50
        Private _Label As String = String.Empty
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Label of the form.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property Label() As String
            Get
                Return _Label
            End Get
            Set(ByVal value As String)
                _Label = value
            End Set
        End Property

        Private _Description As String = String.Empty
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Description of the form.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property

        ''' <summary>
        ''' Not applied by the PredefinedTitle setter either.
        ''' </summary>
        Public Const PredefinedTitleMaxLength As Integer = 50
        Private _PredefinedTitle As String = String.Empty
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' PredefinedTitle of the form.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property PredefinedTitle() As String
            Get
                Return _PredefinedTitle
            End Get
            Set(ByVal value As String)
                _PredefinedTitle = value
            End Set
        End Property
        ''' <summary>
        ''' Text equal to the PredefinedTitle property's name, for places that need the name as a
        ''' string.
        ''' </summary>
        Public Const PROPERTYNAME_PREDEFINEDTITLE As String = "PredefinedTitle"

        ''' <summary>
        ''' Stored as given; Created_LocalTime treats this value as universal time when converting.
        ''' </summary>
        Private _Created As Date
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' The date when the form was created.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property Created() As Date
            Get
                Return _Created
            End Get
            Set(ByVal value As Date)
                _Created = value
            End Set
        End Property
        ''' <summary>
        ''' View of Created in local time. The getter calls ToLocalTime, which treats an Unspecified
        ''' kind as UTC. The setter converts back with ToUniversalTime, which treats Unspecified as
        ''' local, so assigning a local value leaves Created in UTC.
        ''' </summary>
        Public Property Created_LocalTime() As Date
            Get
                Return Created.ToLocalTime
            End Get
            Set(ByVal value As Date)
                Created = value.ToUniversalTime
            End Set
        End Property

        ''' <summary>
        ''' Serialized through UserInformation's own ToXml and FromXml; the separate Id and Name
        ''' properties below are written as plain attributes and are not derived from this object.
        ''' </summary>
        Private _CreatedBy As UserInformation
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' The user who created the form.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property CreatedBy() As UserInformation
            Get
                Return _CreatedBy
            End Get
            Set(ByVal value As UserInformation)
                _CreatedBy = value
            End Set
        End Property

        Private _CreatedBy_Name As String
        Public Property CreatedBy_Name() As String
            Get
                Return _CreatedBy_Name
            End Get
            Set(ByVal value As String)
                _CreatedBy_Name = value
            End Set
        End Property

        Private _CreatedBy_Id As Integer
        Public Property CreatedBy_Id() As Integer
            Get
                Return _CreatedBy_Id
            End Get
            Set(ByVal value As Integer)
                _CreatedBy_Id = value
            End Set
        End Property

        Private _LastEdited As Date
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' The date when the form was last edited.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property LastEdited() As Date
            Get
                Return _LastEdited
            End Get
            Set(ByVal value As Date)
                _LastEdited = value
            End Set
        End Property
        ''' <summary>
        ''' Same local-time wrapper as Created_LocalTime, applied to LastEdited.
        ''' </summary>
        Public Property LastEdited_LocalTime() As Date
            Get
                Return LastEdited.ToLocalTime
            End Get
            Set(ByVal value As Date)
                LastEdited = value.ToUniversalTime
            End Set
        End Property

        Private _LastEditedBy As UserInformation
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' The user who last edited the form.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property LastEditedBy() As UserInformation
            Get
                Return _LastEditedBy
            End Get
            Set(ByVal value As UserInformation)
                _LastEditedBy = value
            End Set
        End Property

        Private _LastEditedBy_Name As String
        Public Property LastEditedBy_Name() As String
            Get
                Return _LastEditedBy_Name
            End Get
            Set(ByVal value As String)
                _LastEditedBy_Name = value
            End Set
        End Property

        Private _LastEditedBy_Id As Integer
        Public Property LastEditedBy_Id() As Integer
            Get
                Return _LastEditedBy_Id
            End Get
            Set(ByVal value As Integer)
                _LastEditedBy_Id = value
            End Set
        End Property

        ''' <summary>
        ''' Friend so code in the assembly can fill it directly; while it stays Nothing, the
        ''' Versions getter loads it.
        ''' </summary>
        Friend _Versions As GartaNiaObjectList(Of FormVersion)
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' The collection of Form Versions associated with this Form.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property Versions() As GartaNiaObjectList(Of FormVersion)
            Get
                ' The first read loads the versions by _FormId and points each version's Form back
                ' to this instance; later reads reuse the cached list. Lists assigned through the
                ' setter are stored as they are, without that back-reference being set.
                If _Versions Is Nothing Then
                    _Versions = Provider.MetaForms_FormVersion.LoadByFormId(_FormId)
                    For Each formVersion As FormVersion In _Versions
                        formVersion.Form = Me
                    Next
                End If
                Return _Versions
            End Get
            Friend Set(ByVal value As GartaNiaObjectList(Of FormVersion))
                _Versions = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing means not loaded yet; CustomFieldsWithoutLoad exposes this state without
        ''' triggering a load.
        ''' </summary>
        Private _CustomFields As GartaNiaObjectList(Of Field)
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' The collection of custom fields associated with this form.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property CustomFields() As GartaNiaObjectList(Of Field)
            Get
                If _CustomFields Is Nothing Then
                    ' An unsaved form has no stored fields, so it gets an empty list without a
                    ' data-layer call; a saved one loads through Field.LoadById with the form id.
                    ' Assigning Nothing through the setter makes the next read load again.
                    If _FormId = 0 Then
                        _CustomFields = New GartaNiaObjectList(Of Field)
                    Else
                        _CustomFields = Field.LoadById(Provider, _FormId)
                    End If
                End If
                Return _CustomFields
            End Get
            Set(ByVal value As GartaNiaObjectList(Of Field))
                _CustomFields = value
            End Set
        End Property
        ''' <summary>
        ''' Returns Nothing when the fields were never loaded or assigned, unlike CustomFields,
        ''' which would load them.
        ''' </summary>
        Public ReadOnly Property CustomFieldsWithoutLoad() As GartaNiaObjectList(Of Field)
            Get
                Return _CustomFields
            End Get
        End Property
        ''' <summary>
        ''' Builds a new dictionary on every read, loading CustomFields first if needed. Fields are
        ''' keyed by Name, and when two share a name the first in list order is kept; for example,
        ''' fields A, B, C named x, y, x give x→A and y→B.
        ''' </summary>
        Public ReadOnly Property CustomFieldsDictionary() As GartaNiaDictionary(Of String, Field)
            Get
                Dim dict As New GartaNiaDictionary(Of String, Field)
                If Me.CustomFields IsNot Nothing Then
                    For Each field As Field In Me.CustomFields
                        If Not dict.ContainsKey(field.Name) Then
                            dict.Add(field.Name, field)
                        End If
                    Next
                End If
                Return dict
            End Get
        End Property
        Public Property CustomFieldsDictionaryWithoutLoad() As GartaNiaDictionary(Of String, Field)
            Get
                ' Never loads: Nothing when the list is absent, an empty dictionary when it is
                ' loaded but empty, otherwise the same first-wins keying by Name as
                ' CustomFieldsDictionary.
                If Not CustomFieldsWithoutLoad Is Nothing Then
                    Dim dict As New GartaNiaDictionary(Of String, Field)
                    If Me.CustomFieldsWithoutLoad.Count > 0 Then
                        For Each field As Field In Me.CustomFieldsWithoutLoad
                            If Not dict.ContainsKey(field.Name) Then
                                dict.Add(field.Name, field)
                            End If
                        Next
                    End If
                    Return dict
                End If
                Return Nothing
            End Get
            Set(ByVal value As GartaNiaDictionary(Of String, Field))
                ' The setter only fills an absent or empty list. A Nothing or empty value is
                ' ignored, and a list that already holds fields is left unchanged; for example,
                ' with 3 fields loaded, assigning 5 adds none.
                If value IsNot Nothing AndAlso value.Count > 0 Then
                    If _CustomFields Is Nothing OrElse _CustomFields.Count = 0 Then
                        ' A new list is created here when none is held yet.
                        If _CustomFields Is Nothing Then
                            _CustomFields = New GartaNiaObjectList(Of Field)()
                        End If
                        ' Adds the dictionary's values, so the keys are dropped and the field
                        ' order follows the dictionary's enumeration.
                        _CustomFields.AddRange(value.Values)
                    End If
                End If
            End Set
        End Property

        Private _ParentId As Integer
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' By now is just relevant for Folder(subfolder)
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Property ParentId() As Integer
            Get
                Return _ParentId
            End Get
            Set(ByVal value As Integer)
                _ParentId = value
            End Set
        End Property

        Private _JournalItemName As String
        ''' <summary>
        ''' Set together with JournalItem, either from the Journal element's Name attribute in the
        ''' XAML or from the journalItemName XML attribute.
        ''' </summary>
        Public Property JournalItemName As String
            Get
                Return _JournalItemName
            End Get
            Set(value As String)
                _JournalItemName = value
            End Set
        End Property

        Private _JournalItem As Integer
        ''' <summary>
        ''' Numeric journal item; JournalItemString writes here when its text parses as an integer,
        ''' and GetJournalItemFromXaml sets it from the Journal element.
        ''' </summary>
        Public Property JournalItem As Integer
            Get
                Return _JournalItem
            End Get
            Set(value As Integer)
                _JournalItem = value
            End Set
        End Property

        Private _JournalItemString As String
        Public Property JournalItemString As String
            Get
                ' Returns the stored text when present, otherwise the number's text; with no text
                ' set and JournalItem 7, the result is "7".
                If Not String.IsNullOrEmpty(_JournalItemString) Then
                    Return _JournalItemString
                Else
                    Return _JournalItem.ToString
                End If
            End Get
            Set(value As String)
                Dim journalItem As Integer = 0
                ' The number is updated only when the text parses as an invariant-culture integer.
                ' "42" sets JournalItem to 42, while "abc" keeps the previous number but is still
                ' stored and returned by the getter.
                If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, journalItem) Then
                    _JournalItem = journalItem
                End If
                _JournalItemString = value
            End Set
        End Property

        ''' <summary>
        ''' Used by FromXml for forms not in the new design. Does nothing when Xaml is empty;
        ''' otherwise it reads every element, so when several Journal elements exist, the last one's
        ''' values are kept.
        ''' </summary>
        Private Sub GetJournalItemFromXaml()
            If Not String.IsNullOrEmpty(_Xaml) Then
                Dim stringReader As StringReader = New StringReader(_Xaml)
                Dim xmlDocument As New XmlDocument()
                ' With no resolver, external resources referenced by the XAML are not fetched
                ' while loading. Malformed XAML makes Load throw an XmlException, which is not
                ' caught here.
                xmlDocument.XmlResolver = Nothing
                xmlDocument.Load(stringReader)
                Dim nodeReader As New XmlNodeReader(xmlDocument)
                Do While nodeReader.Read()
                    Select Case nodeReader.NodeType
                        Case XmlNodeType.Element
                            Select Case nodeReader.Name
                                Case "Journal"
                                    Try
                                        ' A non-numeric Id makes CInt throw, which is caught and
                                        ' stored as 0; for example, Id="12" gives 12 and Id="x"
                                        ' gives 0. The name is read either way.
                                        _JournalItem = CInt(nodeReader.GetAttribute("Id"))
                                    Catch
                                        _JournalItem = 0
                                    End Try
                                    _JournalItemName = nodeReader.GetAttribute("Name")
                            End Select
                    End Select
                Loop
            End If
        End Sub

        ''' <summary>
        ''' Filled by FromXml from isStartForm; SetFormAsStarted changes the stored start form
        ''' through the data layer, not through this property.
        ''' </summary>
        Private _IsStartForm As Boolean
        Public Property IsStartForm() As Boolean
            Get
                Return _IsStartForm
            End Get
            Set(value As Boolean)
                _IsStartForm = value
            End Set
        End Property

        Private _NextFormId As Integer
        Public Property NextFormId() As Integer
            Get
                Return _NextFormId
            End Get
            Set(value As Integer)
                _NextFormId = value
            End Set
        End Property

        Private _NextFormCriteria As GartaNiaObjectList(Of NextFormCriteria)
        Public Property NextFormCriteria() As GartaNiaObjectList(Of NextFormCriteria)
            Get
                ' Creates an empty list on first read, so this getter never returns Nothing. ToXml
                ' reads the field itself, so a list that was never read or assigned is not
                ' written.
                If _NextFormCriteria Is Nothing Then
                    _NextFormCriteria = New GartaNiaObjectList(Of NextFormCriteria)
                End If
                Return _NextFormCriteria
            End Get
            Set(value As GartaNiaObjectList(Of NextFormCriteria))
                _NextFormCriteria = value
            End Set
        End Property

        ''' <summary>
        ''' The list of a form's next-form criteria; FromXmlString reads the stored list.
        ''' </summary>
        Public Class NextFormCriteriaCollection
            Inherits GartaNiaObjectList(Of NextFormCriteria)
        End Class

        Private _MainFormId As Integer
        ''' <summary>
        ''' Only folder FormType can have main form Id with the exception of Share
        ''' </summary>
        Public Property MainFormId() As Integer
            Get
                Return _MainFormId
            End Get
            Set(value As Integer)
                _MainFormId = value
            End Set
        End Property
        Private _IsNewDesign As Boolean = False
        Public Property IsNewDesign() As Boolean
            Get
                Return _IsNewDesign
            End Get
            Set(value As Boolean)
                _IsNewDesign = value
            End Set
        End Property

        ''' <summary>
        ''' True for the Folder and WorkflowDefinition types only; the shared SupportSubForms
        ''' applies the same test to a bare FormType.
        ''' </summary>
        Public ReadOnly Property IsSupportSubForms As Boolean
            Get
                Return Type = FormType.Folder Or Type = FormType.WorkflowDefinition
            End Get
        End Property
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Gets the translated Label of the form.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property TranslatedLabel() As String
            Get
                ' A saved form shows its translated label followed by its name in parentheses; for
                ' example, a label translating to "Orders" with Name "ORD" gives "Orders (ORD)".
                ' An unsaved form shows the general new-form label instead.
                If FormId > 0 Then
                    Return GartaNia.Fundamentals.Label.GetLabel(Me.Label, Provider) & " (" & Name & ")"
                Else
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_NewForm")
                End If
            End Get
        End Property

        ''' <summary>
        ''' True only when all three hold: IsDefault is set, the type is Contact and FormKind is
        ''' NoAction.
        ''' </summary>
        Public ReadOnly Property IsDefaultForVirtualContact() As Boolean
            Get
                Return _IsDefault AndAlso Type = FormType.Contact AndAlso FormKind = Enums.Designer.FormKind.NoAction
            End Get
        End Property

        Public Property IsDefault() As Boolean
            Get
                Return _IsDefault
            End Get
            Set(ByVal value As Boolean)
                _IsDefault = value
            End Set
        End Property
        ''' <summary>
        ''' Declared with Dim, which at class level makes it private; IsDefault and
        ''' IsDefaultForVirtualContact both read it.
        ''' </summary>
        Dim _IsDefault As Boolean = False

        ''' <summary>
        ''' Loaded on first read through LoadAttachedForms with the current FormId; unlike
        ''' CustomFields, an unsaved form with FormId 0 still goes to the data layer.
        ''' </summary>
        Private _AttachedForms As GartaNiaObjectList(Of Form)
        Public Property AttachedForms() As GartaNiaObjectList(Of Form)
            Get
                If _AttachedForms Is Nothing Then
                    _AttachedForms = LoadAttachedForms(Provider, FormId)
                End If
                Return _AttachedForms
            End Get
            Set(ByVal value As GartaNiaObjectList(Of Form))
                _AttachedForms = value
            End Set
        End Property

#End Region
        ''' <summary>
        ''' A form counts as new exactly while FormId is 0; Save leaves it new if the data layer
        ''' returns no positive id.
        ''' </summary>
        Public Overrides ReadOnly Property IsNewObject() As Boolean
            Get
                Return FormId = 0
            End Get
        End Property
#Region "XML-SERIALIZATION"

        ''' <summary>
        ''' Adds this form's attributes to the element built by the base class; the attribute names
        ''' must stay in step with FromXml, which reads the same names.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(element, "id", FormId)
            SetAttribute(element, "type", CInt(Type))
            SetAttribute(element, "description", Description)
            SetAttribute(element, "label", Label)
            SetAttribute(element, "name", Name)

            ' Dates are written as stored, without local-time conversion.
            SetAttribute(element, "created", Created)
            ' Each user object is written only when set, while its id and name attributes are
            ' always written.
            If Not CreatedBy Is Nothing Then CreatedBy.ToXml(element, "createdBy")
            SetAttribute(element, "createdById", CreatedBy_Id)
            SetAttribute(element, "createdByName", CreatedBy_Name)

            SetAttribute(element, "lastEdited", LastEdited)
            If Not LastEditedBy Is Nothing Then LastEditedBy.ToXml(element, "lastEditedBy")
            SetAttribute(element, "lastEditedById", LastEditedBy_Id)
            SetAttribute(element, "lastEditedByName", LastEditedBy_Name)

            SetAttribute(element, "xaml", Xaml)
            SetAttribute(element, "parentId", ParentId)
            SetAttribute(element, "isStartForm", IsStartForm)
            SetAttribute(element, "nextFormId", NextFormId)
            SetAttribute(element, "mainFormId", MainFormId)
            SetAttribute(element, "isNewDesign", IsNewDesign)
            SetAttribute(element, "predefinedTitle", PredefinedTitle)

            ' Uses the field, not the property, so serializing does not create an empty list;
            ' absent criteria are simply omitted.
            If Not _NextFormCriteria Is Nothing Then
                _NextFormCriteria.ToXml(element, "nextFormCriteria")
            End If
            ' Journal data is written only for new-design forms; for other forms, FromXml recovers
            ' it from the xaml attribute instead.
            If IsNewDesign Then
                SetAttribute(element, "journalItem", JournalItem)
                SetAttribute(element, "journalItemName", JournalItemName)
            End If

            ' isDefault, formKind and formUsage are always written here, while FromXml tolerates
            ' their absence.
            SetAttribute(element, "isDefault", IsDefault)

            ' Enums are written as their integer values and converted back implicitly in FromXml.
            SetAttribute(element, "formKind", CInt(FormKind))
            SetAttribute(element, "formUsage", CInt(FormUsage))

            Return element
        End Function

        ''' <summary>
        ''' Rebuilds a Form from an element produced by ToXml. The element's tag must be exactly the
        ''' class name, as in &lt;Form ...&gt;; otherwise ArgumentException is thrown before
        ''' anything is read.
        ''' </summary>
        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Form
            If currentElement.Name <> GetType(Form).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Form).Name, currentElement.Name))
            End If

            Dim object_ As New Form(provider)
            With object_
                .FormId = GetInteger(currentElement, "id")
                .Description = GetString(currentElement, "description")
                .Label = GetString(currentElement, "label")
                .Name = GetString(currentElement, "name")
                ' The integer is converted to FormType implicitly and assigned through the Friend
                ' setter.
                .Type = GetInteger(currentElement, "type")
                .PredefinedTitle = GetString(currentElement, "predefinedTitle")

                .Created = GetDate(currentElement, "created")
                .CreatedBy = UserInformation.FromXml(provider, currentElement, "createdBy")
                .CreatedBy_Id = GetInteger(currentElement, "createdById")
                .CreatedBy_Name = GetString(currentElement, "createdByName")

                .LastEdited = GetDate(currentElement, "lastEdited")
                .LastEditedBy = UserInformation.FromXml(provider, currentElement, "lastEditedBy")
                .LastEditedBy_Id = GetInteger(currentElement, "lastEditedById")
                .LastEditedBy_Name = GetString(currentElement, "lastEditedByName")

                ' Xaml must be assigned before GetJournalItemFromXaml runs below, since that
                ' method parses this field.
                .Xaml = GetString(currentElement, "xaml")
                .ParentId = GetInteger(currentElement, "parentId")
                .IsStartForm = GetBoolean(currentElement, "isStartForm")
                .NextFormId = GetInteger(currentElement, "nextFormId")
                .MainFormId = GetInteger(currentElement, "mainFormId")
                .IsNewDesign = GetBoolean(currentElement, "isNewDesign")
                ' Assigned to the field directly, bypassing the property that creates an empty
                ' list on read.
                ._NextFormCriteria = GartaNiaObjectList(Of NextFormCriteria).FromXml(provider.NextFormCriteria, currentElement, "nextFormCriteria")

                ' New-design forms take journal data from attributes, but only when journalItem is
                ' present; otherwise the defaults stay. Other forms derive it from the XAML.
                If .IsNewDesign Then
                    If currentElement.Attributes("journalItem") IsNot Nothing Then
                        .JournalItem = GetInteger(currentElement, "journalItem")
                        ' Setting the text from the number keeps both in agreement: JournalItem 15
                        ' makes JournalItemString "15", which parses back to 15.
                        .JournalItemString = .JournalItem.ToString
                        .JournalItemName = GetString(currentElement, "journalItemName")
                    End If
                Else
                    object_.GetJournalItemFromXaml()
                End If

                ' These three attributes are optional; when missing, IsDefault stays False and
                ' FormKind and FormUsage stay NoAction.
                If currentElement.Attributes("isDefault") IsNot Nothing Then
                    .IsDefault = GetBoolean(currentElement, "isDefault")
                End If

                If currentElement.Attributes("formKind") IsNot Nothing Then
                    .FormKind = GetInteger(currentElement, "formKind")
                End If

                If currentElement.Attributes("formUsage") IsNot Nothing Then
                    .FormUsage = GetInteger(currentElement, "formUsage")
                End If
            End With

            Return object_
        End Function

#End Region

#Region "CLONING"
        ''' <summary>
        ''' Creates a new object that is a copy of the current instance.
        ''' </summary>
        Public Overloads Function Clone() As Form
            ' Delegates to the base class's Clone and casts the result; how deep the copy goes is
            ' decided there.
            Return CType(MyBase.Clone(), Form)
        End Function

#End Region
#Region "LOAD"
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Sets the form a started form.
        ''' Before assigning the form as started form, all other forms are removed as started form.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Shared Sub SetFormAsStarted(ByVal provider As Provider, ByVal formId As Integer)

            ' Passes the id straight to the data layer; no provider or id check is made here,
            ' unlike the load methods.
            provider.MetaForms_Form.SetFormAsStarted(formId)

        End Sub
        Public Shared Sub SetFormAsDefaultForVirtualContact(ByVal provider As Provider, ByVal formId As Integer)

            provider.MetaForms_Form.SetFormAsDefaultForVirtualContact(formId)

        End Sub
        ''' <summary>
        ''' All three values go to the data layer unchanged, with no argument checks.
        ''' </summary>
        Public Shared Sub SetFormAsDefault(ByVal provider As Provider, ByVal formId As Integer, ByVal type As FormType, ByVal formKind As FormKind)

            provider.MetaForms_Form.SetFormAsDefault(formId, type, formKind)

        End Sub
#End Region
#Region "RELOAD"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Reloads the object from the database
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Overrides Sub Reload()
        End Sub

#End Region

#Region "LOAD LIST"
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Loads all forms with ParentId
        ''' </summary>
        ''' <param name="provider">A provider Object used to access data source.</param>
        ''' <returns>List of Form.</returns>
        ''' -----------------------------------------------------------------------------
        Public Shared Function LoadByParentId(ByVal provider As Provider, ByVal parentId As Integer, Optional ByVal sortType As SortType = SortType.ByName) As GartaNiaObjectList(Of Form)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' parentId is not range-checked; 0 or negative values go to the data layer as given.
            Return provider.MetaForms_Form.LoadByParentId(parentId, sortType)
        End Function
#End Region

        ''' <summary>
        ''' The sort type here has no default, unlike the other list loaders.
        ''' </summary>
        Public Shared Function LoadByTypeAndKind(ByVal provider As Provider, ByVal type As FormType, ByVal formKind As FormKind, ByVal sortType As SortType) As GartaNiaObjectList(Of Form)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.MetaForms_Form.LoadByTypeAndKind(type, formKind, sortType)
        End Function
        Public Shared Function LoadByType(ByVal provider As Provider, ByVal type As FormType, Optional ByVal sortType As SortType = SortType.ByName) As GartaNiaObjectList(Of Form)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.MetaForms_Form.LoadByType(type, sortType)
        End Function
        Public Shared Function LoadByTypeWithTitle(ByVal provider As Provider, ByVal type As FormType, Optional ByVal sortType As SortType = SortType.ByName) As GartaNiaObjectList(Of Form)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.MetaForms_Form.LoadByTypeWithTitle(type, sortType)
        End Function


        ''' <summary>
        ''' Returns the data layer's result, and only a positive id is written back to FormId. A
        ''' return of 0 leaves an unsaved form new, while a return of 12 makes FormId 12.
        ''' </summary>
        Public Function Save() As Integer
            Dim formId As Integer = Provider.MetaForms_Form.Save(Me)
            If formId > 0 Then
                Me.FormId = formId
            End If
            Return formId
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Checks if specific data is used. For dependencies information, see wiki.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Shared Function InUse(provider As Provider, ByVal formId As Integer) As Boolean
            ' 0 answers False without touching the provider; negative ids are passed on.
            If formId = 0 Then Return False
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.MetaForms_Form.InUse(formId)
        End Function
        ''' <summary>
        ''' Instance form of the check, using this form's FormId; an unsaved form is never in use.
        ''' </summary>
        Public Function InUse() As Boolean
            If FormId = 0 Then Return False

            Return Provider.MetaForms_Form.InUse(FormId)
        End Function
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Deletes specific data.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Shared Sub Delete(ByVal provider As Provider, ByVal formId As Integer)
            ' The id is checked before the provider, so Delete(Nothing, 0) throws
            ' ArgumentOutOfRangeException, not ArgumentNullException.
            If formId <= 0 Then Throw New ArgumentOutOfRangeException("formId", "formId must be greater than 0.")
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            provider.MetaForms_Form.Delete(formId)
        End Sub

        ''' <summary>
        ''' The meaning of the returned flag comes from the data layer; this method only checks the
        ''' provider.
        ''' </summary>
        Public Shared Function CheckName(provider As Provider, ByVal id As Integer, ByVal name As String, ByVal type As FormType) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.MetaForms_Form.CheckName(id, name, type)
        End Function

        ''' <summary>
        ''' Checks the current FormId, Name and Type through the instance's own Provider.
        ''' </summary>
        Public Function CheckName() As Boolean
            If Provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return Provider.MetaForms_Form.CheckName(FormId, Name, Type)
        End Function
        Public Shared Function LoadByMainFormId(ByVal provider As Provider, ByVal mainFormId As Integer, Optional ByVal sortType As SortType = SortType.ByName) As GartaNiaObjectList(Of Form)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.MetaForms_Form.LoadByMainFormId(mainFormId, sortType)
        End Function
        ''' <summary>
        ''' Returns TranslatedLabel, so a saved form prints as its translated label plus its name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return TranslatedLabel
        End Function
        Public Shared Function ExistUserForm(provider As Provider, formKind As FormKind) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.MetaForms_Form.ExistUserForm(formKind)
        End Function

        Public Shared Function LoadUserForm(provider As Provider, formKind As FormKind) As Form
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.MetaForms_Form.LoadUserForm(formKind)
        End Function

        ''' <summary>
        ''' Same test as IsSupportSubForms, usable before a Form instance exists.
        ''' </summary>
        Public Shared Function SupportSubForms(type As FormType) As Boolean
            Return type = FormType.Folder Or type = FormType.WorkflowDefinition
        End Function
        Public Shared Function LoadByName(provider As Provider, type As FormType, name As String) As Form
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.MetaForms_Form.LoadByName(type, name)
        End Function
        Public Shared Function LoadDefaultForVirtualContact(provider As Provider) As Form
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.MetaForms_Form.LoadDefaultForVirtualContact()
        End Function
        ''' <summary>
        ''' Looks up by the same type and kind pair that SetFormAsDefault takes.
        ''' </summary>
        Public Shared Function LoadDefault(provider As Provider, type As FormType, formKind As FormKind) As Form
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.MetaForms_Form.LoadDefault(type, formKind)
        End Function
        ''' <summary>
        ''' Used by the AttachedForms getter; the id is passed through without a range check.
        ''' </summary>
        Public Shared Function LoadAttachedForms(provider As Provider, formId As Integer) As GartaNiaObjectList(Of Form)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.MetaForms_Form.LoadAttachedForms(formId)
        End Function
        ''' <summary>
        ''' attachedFormIds is forwarded as one string; its format is interpreted by the data layer.
        ''' </summary>
        Public Shared Sub UpdateAttachedForms(provider As Provider, formId As Integer, attachedFormIds As String)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.MetaForms_Form.UpdateAttachedForms(formId, attachedFormIds)
        End Sub
        Public Shared Sub AttachForm(provider As Provider, formId As Integer, attachedFormId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.MetaForms_Form.AttachForm(formId, attachedFormId)
        End Sub
        Public Shared Sub DetachForm(provider As Provider, formId As Integer, attachedFormId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.MetaForms_Form.DetachForm(formId, attachedFormId)
        End Sub
        Public Shared Function CanAttachForm(provider As Provider, formId As Integer, attachedFormId As Integer) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.MetaForms_Form.CanAttachForm(formId, attachedFormId)
        End Function

        ''' <summary>
        ''' Non-positive ids and unknown forms both return Nothing rather than an empty dictionary;
        ''' otherwise the loaded form goes to the overload below.
        ''' </summary>
        Public Shared Function LoadAllXamlControlsByFormId(provider As Provider, designId As Integer) As Dictionary(Of String, Designer.XamlControl)
            ' The provider is checked first here, so a Nothing provider throws even when designId
            ' is 0, unlike LoadById.
            CheckProvider(provider, NameOf(LoadAllXamlControlsByFormId))
            If designId <= 0 Then
                Return Nothing
            End If
            ' LoadById returns Nothing for 0 only; positive ids reach the data layer, which may
            ' also return Nothing.
            Dim formDesign As Form = LoadById(provider, designId)
            If formDesign Is Nothing Then
                Return Nothing
            End If

            Return LoadAllXamlControlsByFormId(provider, formDesign)
        End Function
        ''' <summary>
        ''' Parses the form's XAML into tabs and walks each tab's top-level controls in order,
        ''' adding each usable control under a key; the first control to claim a key keeps it.
        ''' </summary>
        Public Shared Function LoadAllXamlControlsByFormId(provider As Provider, formDesign As Form) As Dictionary(Of String, Designer.XamlControl)
            CheckProvider(provider, NameOf(LoadAllXamlControlsByFormId))
            If formDesign Is Nothing Then
                Return Nothing
            End If

            ' The XAML is parsed on each call; nothing is cached on the form.
            Dim designTabControl As Designer.TabControl = Designer.TabControl.FromXmlString(provider, formDesign.Xaml)

            Dim builder As New StringBuilder()
            Dim metaformXamlControlsDict As New Dictionary(Of String, Designer.XamlControl)
            For Each tabItem As Designer.TabItem In designTabControl.Items
                For Each control As Designer.XamlControl In tabItem.Controls
                    ' Nothing entries and global built-in fields are skipped entirely, including
                    ' their child controls.
                    If control Is Nothing Then
                        builder.AppendLine("Empty Xaml")
                    ElseIf Not Designer.XamlControl.GetIfIsGlobalField(control.BuiltInField) Then
                        builder.AppendLine(String.Format("Xaml: BuiltInField: {0}, BaseFieldAlias: {1}, Label: {2}, FieldType: {3}", control.BuiltInField, control.BaseFieldAlias, control.Label, control.FieldType))
                        ' A built-in field without an alias is keyed by its Label, so Label
                        ' "Status" gives key "Status". Any control with a non-empty BaseFieldAlias
                        ' is keyed by that alias, such as "Amount". A NoAction control with no
                        ' alias gets no entry.
                        If String.IsNullOrEmpty(control.BaseFieldAlias) AndAlso control.BuiltInField <> Enums.Designer.BuiltInField.NoAction Then
                            If Designer.XamlControl.GetIfIsGlobalField(control.BuiltInField) Then
                                Continue For
                            ElseIf Not String.IsNullOrEmpty(control.Label) AndAlso Not metaformXamlControlsDict.ContainsKey(control.Label) Then
                                metaformXamlControlsDict.Add(control.Label, control)
                            End If
                        Else
                            If Not String.IsNullOrEmpty(control.BaseFieldAlias) AndAlso Not metaformXamlControlsDict.ContainsKey(control.BaseFieldAlias) Then
                                metaformXamlControlsDict.Add(control.BaseFieldAlias, control)
                            End If
                        End If

                        ' Children are walked whether or not the parent got an entry, and they are
                        ' added to the same dictionary.
                        If Not control.Controls Is Nothing AndAlso control.Controls.Count > 0 Then
                            ExtractChildXamlControlsToDict(provider, control, metaformXamlControlsDict)
                        End If
                    End If
                Next
            Next
            Return metaformXamlControlsDict
        End Function
        ''' <summary>
        ''' Depth-first walk of a control's children into the shared dictionary, creating the
        ''' dictionary if it is Nothing; a parent with no children adds nothing.
        ''' </summary>
        Private Shared Sub ExtractChildXamlControlsToDict(provider As Provider, parentXamlContol As Designer.XamlControl, ByRef metaformXamlControlsDict As Dictionary(Of String, Designer.XamlControl))
            If Not parentXamlContol Is Nothing AndAlso Not parentXamlContol.Controls Is Nothing AndAlso parentXamlContol.Controls.Count <> 0 Then
                If metaformXamlControlsDict Is Nothing Then metaformXamlControlsDict = New Dictionary(Of String, Designer.XamlControl)
                For Each control As Designer.XamlControl In parentXamlContol.Controls
                    ' A child whose label (for NoAction) or alias (for built-in fields) is empty
                    ' is skipped together with all its descendants, unlike the top-level walk,
                    ' which always visits children.
                    If Not control Is Nothing AndAlso Not Designer.XamlControl.GetIfIsGlobalField(control.BuiltInField) Then
                        Dim keyName As String = String.Empty
                        If control.BuiltInField = Enums.Designer.BuiltInField.NoAction Then
                            keyName = control.Label
                        Else
                            keyName = control.BaseFieldAlias
                        End If
                        If Not String.IsNullOrEmpty(keyName) Then
                            If Not metaformXamlControlsDict.ContainsKey(control.BaseFieldAlias) Then
                                metaformXamlControlsDict.Add(control.BaseFieldAlias, control)
                            End If
                            If Not control.Controls Is Nothing AndAlso control.Controls.Count > 0 Then
                                ExtractChildXamlControlsToDict(provider, control, metaformXamlControlsDict)
                            End If
                        End If
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Scans the values in the dictionary's enumeration order and returns the first
        ''' BuiltInControl whose BuiltInField matches. Returns Nothing for a Nothing or empty
        ''' dictionary, or when none matches.
        ''' </summary>
        Public Shared Function FindBuiltInXamlControlInDictionary(metaformXamlControlsDict As Dictionary(Of String, Designer.XamlControl), builtInField As Enums.Designer.BuiltInField) As Designer.XamlControl
            If metaformXamlControlsDict Is Nothing OrElse metaformXamlControlsDict.Count = 0 Then
                Return Nothing
            Else
                For Each metaformXamlControl As Designer.XamlControl In metaformXamlControlsDict.Values
                    If TypeOf metaformXamlControl Is Designer.BuiltInControl AndAlso metaformXamlControl.BuiltInField = builtInField Then
                        Return metaformXamlControl
                    End If
                Next
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Guard used by both LoadAllXamlControlsByFormId overloads; the calling method's name is
        ''' included in the exception.
        ''' </summary>
        Private Shared Sub CheckProvider(ByVal provider As Provider, nameOfMethod As String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
            End If
        End Sub
    End Class

End Namespace
