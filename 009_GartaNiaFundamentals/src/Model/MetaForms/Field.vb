' Models one form field of the meta-form designer and holds the shared loaders, caches and label
' lookups built around it. An instance carries its identity, type and audit data, plus Values and
' Properties lists that are created on first read. The Properties setter filters by the current
' Type, so Type has to be set first, as the constructors and FromXml do. Most shared Load methods
' check the provider, forward to provider.MetaForms_Field and sometimes reshape the result into
' dictionaries or filtered lists. Shared fields cache data for the whole process: the responsible
' field, the signer field, the mirror-field label dictionaries, and an opt-in name cache switched
' on and off by StartUsingCache and StopUsingCache.
Imports System.Globalization
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Enums.Designer
Imports System.Linq


Namespace Model.MetaForms
  ''' <summary>
  ''' The debugger shows id, name and type in the same format that the DebuggerDisplay property near
  ''' the end of the class produces.
  ''' </summary>
  <DebuggerDisplay("FieldId-{FieldId}; Name-{Name}; Type-{Type.ToString()}")> _
  Public Class Field
    Inherits GartaNiaObject



#Region "Constants"
    Public Const Invoice_VAT_code As String = "scannote_vat"
    Public Const Invoice_currency_code As String = "scannote_currencycode"
    Public Const Invoice_payment_code As String = "scannote_paymentcode"
    Public Const Talrerio_responsible As String = "renrivoresponsible"
    ''' <summary>
    ''' Separates the entries of a field name list. LoadByNameList splits its input on this
    ''' character and uses it again to join the names it sends to the provider, so "a;b;;c" yields
    ''' a, b and c.
    ''' </summary>
    Public Const CONST_ValueRelatedValueDelimiter As String = ";"
    Public Const CONST_RelatedValueDelimiter As String = ","
    Public Const CONST_ValueDelimiter As String = "-"
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Leaves Type at its default value. Outside the assembly a field is obtained through Create or
    ''' through the two-argument overload.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Type is set right after construction, so any later Properties assignment is filtered against
    ''' the intended type rather than the default.
    ''' </summary>
    Public Sub New(ByVal provider As Provider, ByVal type As BaseFieldType)
      Me.New(provider)
      Me.Type = type
    End Sub
#End Region

    ''' <summary>
    ''' Get the value of a property by PropertyType
    ''' </summary>
    Default Public ReadOnly Property FieldPropetyValue(ByVal propertyType As PropertyType) As String
      Get
        ' Scans Properties in order, and the first selection with a matching PropertyId wins.
        ' Unlike GetFieldPropertyValue, a missing property yields String.Empty here instead of
        ' Nothing.
        For Each item As PropertySelection In Properties
          If item.PropertyId = propertyType Then
            Return item.Value
          End If
        Next
        Return String.Empty
      End Get
    End Property

#Region "Public property declarations"
    Public Property TabId As Integer
    ''' <summary>
    ''' FieldId 0 marks a field that has not been saved. Equals then compares by Name, and
    ''' LoadByFieldId treats 0 as meaning no field.
    ''' </summary>
    Public Property FieldId As Integer
    Public Const NameMaxLength As Integer = 50
    Public Property Name As String
    ''' <summary>
    ''' Type drives SearchSupportable, TypeName, Image, AliasIsSupported and the Properties filter,
    ''' so it must be set before Properties is assigned.
    ''' </summary>
    Public Property Type As BaseFieldType

    ''' <summary>
    ''' True for the thirteen types listed. Every other type, such as Link, Grid, Formula,
    ''' ContactPicker or ExternalLookup, reports as not searchable.
    ''' </summary>
    Public ReadOnly Property SearchSupportable As Boolean
      Get
        If Me.Type = BaseFieldType.Boolean OrElse Me.Type = BaseFieldType.Enumerationvalue OrElse Me.Type = BaseFieldType.DateTime OrElse Me.Type = BaseFieldType.Double OrElse Me.Type = BaseFieldType.GroupManager OrElse Me.Type = BaseFieldType.Integer OrElse Me.Type = BaseFieldType.ItemSelector OrElse Me.Type = BaseFieldType.MultiLineText OrElse Me.Type = BaseFieldType.Partpicker OrElse Me.Type = BaseFieldType.RadioButtons OrElse Me.Type = BaseFieldType.Text OrElse Me.Type = BaseFieldType.UserPicker OrElse Me.Type = BaseFieldType.SuperGrid Then
          Return True
        Else
          Return False
        End If
      End Get
    End Property

    Public Const LabelMaxLength As Integer = 50
    Public Property Label As String

    ''' <summary>
    ''' Combines the translated label with the raw name. A Label key that GetLabel turns into
    ''' "Amount" together with Name "amt" gives "Amount (amt)". Without a Name only the translated
    ''' label is returned, and without a Label only the Name, which may itself be Nothing.
    ''' </summary>
    Public ReadOnly Property DisplayName As String
      Get
        If Not String.IsNullOrEmpty(Me.Label) Then
          If Not String.IsNullOrEmpty(Me.Name) Then
            Return GartaNia.Fundamentals.Label.GetLabel(Me.Label, Me.Provider) & " (" & Me.Name & ")"
          Else
            Return GartaNia.Fundamentals.Label.GetLabel(Me.Label, Me.Provider)
          End If
        Else
          Return Me.Name
        End If
      End Get
    End Property

    ''' <summary>
    ''' Makes the same choice as DisplayName but drops the name suffix, so Label "Amount" with Name
    ''' "amt" shows just "Amount".
    ''' </summary>
    Public ReadOnly Property Caption As String
      Get
        If Not String.IsNullOrEmpty(Me.Label) Then
          Return GartaNia.Fundamentals.Label.GetLabel(Me.Label, Me.Provider)
        Else
          Return Me.Name
        End If
      End Get
    End Property

    ''' <summary>
    ''' A text to be shown in a tooltip above the control.
    ''' </summary>
    Public Property ToolTip As String
    ''' <summary>
    ''' When changing this it is mandatory to update the table 
    ''' SupportedValueTypes in all the databases! It should reflect
    ''' all the EnumValues 
    ''' </summary>
    Public Property EnumValues As FieldEnumValue
    ''' <summary>
    ''' Created holds UTC. Created_LocalTime converts on both read and write, so setting 10:00 local
    ''' in a UTC+2 zone stores 08:00 in Created.
    ''' </summary>
    Public Property Created As Date
    Public Property Created_LocalTime() As Date
      Get
        Return Created.ToLocalTime
      End Get
      Set(ByVal value As Date)
        Created = value.ToUniversalTime
      End Set
    End Property
    ''' <summary>
    ''' The user object and the separate _Id and _Name values are serialised independently, and
    ''' ToXml writes the object only when it is not Nothing.
    ''' </summary>
    Public Property CreatedBy As GartaNia.Fundamentals.Model.Users.UserInformation
    Public Property CreatedBy_Name As String
    Public Property CreatedBy_Id As Integer
    ''' <summary>
    ''' LastEdited follows the same UTC rule as Created, with LastEdited_LocalTime as the converting
    ''' view.
    ''' </summary>
    Public Property LastEdited As Date
    Public Property LastEdited_LocalTime() As Date
      Get
        Return LastEdited.ToLocalTime
      End Get
      Set(ByVal value As Date)
        LastEdited = value.ToUniversalTime
      End Set
    End Property
    Public Property LastEditedBy As GartaNia.Fundamentals.Model.Users.UserInformation
    Public Property LastEditedBy_Name As String
    Public Property LastEditedBy_Id As Integer
    ''' <summary>
    ''' Creates an empty list on first read, so callers can add values without a null check.
    ''' Assigning Nothing resets it, and the next read creates a fresh empty list.
    ''' </summary>
    Public Property Values() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Value)
      Get
        If _Values Is Nothing Then _Values = New GartaNiaObjectList(Of Value)
        Return _Values
      End Get
      Set(ByVal value As GartaNiaObjectList(Of Value))
        _Values = value
      End Set
    End Property
    Private _Values As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Value)

    ''' <summary>
    ''' A list of properties for the control.
    ''' </summary>
    Public Property Properties As GartaNiaObjectList(Of PropertySelection)
      Get
        ' Reading creates an empty list when none is stored yet.
        If _Properties Is Nothing Then _Properties = New GartaNiaObjectList(Of PropertySelection)
        Return _Properties
      End Get
      Set(ByVal value As GartaNiaObjectList(Of PropertySelection))
        ' Each assignment stores a new list built by FilterOnlyUniqueProperties, keeping only
        ' allowed, first-seen PropertyIds for the current Type. Items added later through the list
        ' returned by the getter bypass this filter.
        _Properties = FilterOnlyUniqueProperties(value)
      End Set
    End Property
    Private _Properties As GartaNiaObjectList(Of PropertySelection)

    ''' <summary>
    ''' Determines if the Field is use the in document archiving
    ''' </summary>
    Public Property UseInDocumentArchiving As Boolean

    ''' <summary>
    ''' Determines if the Field is use the in project archiving
    ''' </summary>
    Public Property UseInProjectsArchiving As Boolean

    ''' <summary>
    ''' Determines if the Field is use the in contact archiving
    ''' </summary>
    Public Property UseInContactsArchiving As Boolean

    ''' <summary>
    ''' The description for the Field
    ''' </summary>
    Public Property Description As String
#End Region

#Region "Public property implementations"
    ''' <summary>
    ''' Lists and combo boxes that call ToString show the DisplayName text, for example "Amount
    ''' (amt)".
    ''' </summary>
    Public Overloads Overrides Function ToString() As String
      Return Me.DisplayName
    End Function

    ''' <summary>
    ''' Serialised as useInSearch. It is independent of SearchSupportable, which is derived from
    ''' Type alone.
    ''' </summary>
    Public Property UseInSearch As Boolean = False
#End Region


    ''' <summary>
    ''' Converts a  set of properties to a list of properties to asign to a control. The returned set of properties will contain unique PropertyTypeIDs only. Properties with previously specified PropertyTypeIDs will be removed from the set to ensure uniqueness. 
    ''' </summary>
    ''' <param name="sourceProperties"></param>
    ''' <returns>A GartaNiaObjectList(Of PropertySelection) containing only unique PropertyTypeIDs set to a control</returns>
    ''' <remarks>The difference in the set is only upon the recieval of dublicate PropertyTypeID by different TabID. We do not care about potential conflicts between properties similar by TypeID, but different by their value or else in other parameters. </remarks>
    Private Function FilterOnlyUniqueProperties(ByVal sourceProperties As GartaNiaObjectList(Of PropertySelection)) As GartaNiaObjectList(Of PropertySelection)
      ' Builds a new list and leaves the caller's list untouched. A Nothing input gives an empty
      ' list.
      Dim properties = New GartaNiaObjectList(Of PropertySelection)
      If sourceProperties Is Nothing Then
        Return properties
      End If

      ' Records PropertyIds already taken, so the first occurrence wins. For a GroupManager field
      ' given Mandatory, Mandatory again and IncludeUsers, the result is the first Mandatory
      ' followed by IncludeUsers.
      Dim propertiesIds = New List(Of PropertyType)
      For Each p As PropertySelection In sourceProperties
        If Not propertiesIds.Contains(p.PropertyId) AndAlso AllowedPropertySelection(p) Then
          properties.Add(p)
          propertiesIds.Add(p.PropertyId)
        End If
      Next

      Return properties
    End Function

    ''' <summary>
    ''' Decides by this field's Type, which is why Type must be set before Properties. GroupManager
    ''' fields accept only Mandatory, IncludeUsers and IncludeGroups, and every other type accepts
    ''' any selection that is not Nothing.
    ''' </summary>
    Private Function AllowedPropertySelection(ByVal propertySelection As PropertySelection) As Boolean

      If propertySelection Is Nothing Then
        Return False
      End If

      Select Case Me.Type
        Case BaseFieldType.GroupManager
          Select Case propertySelection.PropertyId
            Case PropertyType.Mandatory, PropertyType.IncludeUsers, PropertyType.IncludeGroups
              Return True
            Case Else
              Return False
          End Select
        Case Else
          Return True
      End Select
    End Function

    ''' <summary>
    ''' Get a property by PropertyType
    ''' </summary>
    Public ReadOnly Property PropertySelection(ByVal propertyType As PropertyType) As PropertySelection
      Get
        ' Returns the matching selection object itself, so changes made to it affect this field.
        ' Returns Nothing when no selection has that PropertyId.
        For Each i As PropertySelection In Properties
          If i.PropertyId = propertyType Then
            Return i
          End If
        Next
        Return Nothing
      End Get
    End Property

#Region "Ignoring in XML"
    ''' <summary>
    ''' The name of the field in the form where e.g. partpickers are placed in several tabs.
    ''' </summary>
    Public Property FormFieldName As String
#End Region

#Region "Any other properties"
    ''' <summary>
    ''' Maps the type to a translated display name. Types without a Case here, such as Attachment or
    ''' Outlook, fall through and the property returns Nothing.
    ''' </summary>
    Public ReadOnly Property TypeName() As String
      Get
        Select Case Me.Type
          Case BaseFieldType.Boolean
            Return GartaNia.Fundamentals.Label.GetLabel("@designer_checkbox")
          Case BaseFieldType.Enumerationvalue
            Return GartaNia.Fundamentals.Label.GetLabel("@designer_combobox")
          Case BaseFieldType.DateTime
            Return GartaNia.Fundamentals.Label.GetLabel("@designer_date")
          Case BaseFieldType.Double
            Return GartaNia.Fundamentals.Label.GetLabel("@designer_double")
          Case BaseFieldType.Integer
            Return GartaNia.Fundamentals.Label.GetLabel("@designer_integer")
          Case BaseFieldType.MultiLineText
            Return GartaNia.Fundamentals.Label.GetLabel("@designer_multilinetextbox")
          Case BaseFieldType.Partpicker
            Return GartaNia.Fundamentals.Label.GetLabel("@Partpicker_Partpicker")
          Case BaseFieldType.RadioButtons
            Return GartaNia.Fundamentals.Label.GetLabel("@designer_radiobutton")
          Case BaseFieldType.Text
            Return GartaNia.Fundamentals.Label.GetLabel("@designer_textbox")
          Case BaseFieldType.GroupManager
            Return GartaNia.Fundamentals.Label.GetLabel("@General_GroupPicker")
          Case BaseFieldType.UserPicker
            Return GartaNia.Fundamentals.Label.GetLabel("@designer_userpicker")
          Case BaseFieldType.Link
            Return GartaNia.Fundamentals.Label.GetLabel("@General_Link")
          Case BaseFieldType.ContactPicker
            Return GartaNia.Fundamentals.Label.GetLabel("@ContactList_ContactList")
          Case BaseFieldType.ItemSelector
            Return GartaNia.Fundamentals.Label.GetLabel("@ItemSelector_ItemSelector")
          Case BaseFieldType.Grid
            Return GartaNia.Fundamentals.Label.GetLabel("@Grid_Grid")
          Case BaseFieldType.Formula
            Return GartaNia.Fundamentals.Label.GetLabel("@Designer_Formula")
          Case BaseFieldType.ExternalLookup
            Return GartaNia.Fundamentals.Label.GetLabel("@General_ExternalLookup")
          Case BaseFieldType.SuperGrid
            Return GartaNia.Fundamentals.Label.GetLabel("@MF_SuperGrid")
        End Select
      End Get

    End Property

    ''' <summary>
    ''' Delegates to the shared ImageByType, so instance callers and type-only callers get the same
    ''' icon.
    ''' </summary>
    Public ReadOnly Property Image() As GartaNia.Fundamentals.Enums.Images
      Get
        Return ImageByType(Me.Type)
      End Get
    End Property

    Public Property FieldTextType As FieldTextType
    ''' <summary>
    ''' Only Enumerationvalue fields report alias support.
    ''' </summary>
    Public ReadOnly Property AliasIsSupported As Boolean
      Get
        Select Case Me.Type
          Case BaseFieldType.Enumerationvalue
            Return True
          Case Else
            Return False
        End Select
      End Get
    End Property

    ''' <summary>
    ''' LoadNgDPDistributionFields sets this to True on the text fields it builds from a contact's
    ''' CustomData.
    ''' </summary>
    Public Property LetterMergeDistribution As Boolean = False 'Store where used if field is determined by contact options 	

    ''' <summary>
    ''' Loads the id once and keeps it in a shared field, so the provider passed on later calls is
    ''' not used. If the load itself returns -1, the sentinel remains and the next call loads again.
    ''' </summary>
    Public Shared ReadOnly Property ResponsibleFormFieldId(ByVal provider As Provider) As Integer
      Get
        If _ResponsibleFormFieldId = UNKNOWN_RESPONSIBLE_FORM_FIELD_ID Then
          ' must be load !
          _ResponsibleFormFieldId = provider.MetaForms_Field.LoadResponsibleFormFieldId
        End If
        Return _ResponsibleFormFieldId
      End Get
    End Property
    ''' <summary>
    ''' -1 means the id is not loaded yet, and this value must match
    ''' UNKNOWN_RESPONSIBLE_FORM_FIELD_ID.
    ''' </summary>
    Private Shared _ResponsibleFormFieldId As Integer = -1

    Public Const RESPONSIBLE_FIELDNAME As String = "Responsible"
    Private Const UNKNOWN_RESPONSIBLE_FORM_FIELD_ID As Integer = -1
    Public Const NO_RESPONSIBLE_USERPICKER As Integer = 0


    ''' <summary>
    ''' Loaded once and shared by all callers. A Nothing provider returns whatever is cached,
    ''' possibly Nothing. For a web service provider a clone does the load and is disposed in
    ''' Finally, so the caller's instance is not used for this request. A Nothing load result is not
    ''' remembered, so the next call tries again.
    ''' </summary>
    Public Shared ReadOnly Property ResponsibleFormField(ByVal provider As Provider) As Field
      Get
        If _ResponsibleFormField Is Nothing AndAlso provider IsNot Nothing Then
          Dim cp As Provider = Nothing
          If TypeOf provider Is GartaNia.Fundamentals.Model.Providers.WebService.Provider Then
            cp = CType(provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider).Clone
          End If
          Try
            If cp IsNot Nothing Then
              _ResponsibleFormField = cp.MetaForms_Field.LoadResponsibleField()
            Else
              _ResponsibleFormField = provider.MetaForms_Field.LoadResponsibleField
            End If
          Finally
            If cp IsNot Nothing Then cp.Dispose()
          End Try
          cp = Nothing
        End If
        Return _ResponsibleFormField
      End Get
    End Property
    Private Shared _ResponsibleFormField As Field

    Public Shared ReadOnly Property ExternalElectronicSignerField(ByVal provider As Provider) As Field
      Get
        ' The _IsLoaded flag makes the lookup run once even when no field is found, so a missing
        ' field is not queried again while the shared fields live. The flag is set only after
        ' LoadByNameList returns, so an exception leaves it unset and a later call retries.
        If _ExternalElectronicSignerField Is Nothing AndAlso provider IsNot Nothing AndAlso Not _IsLoadedExternalElectronicSignerField Then
          ' must be load !
          Dim fields As GartaNiaObjectList(Of Field) = provider.MetaForms_Field.LoadByNameList("ExternalElectronicSigner")
          _IsLoadedExternalElectronicSignerField = True
          ' When several fields match, only the first is kept.
          If fields Is Nothing OrElse fields.Count = 0 Then
            _ExternalElectronicSignerField = Nothing
          Else
            _ExternalElectronicSignerField = fields(0)
          End If

        End If
        Return _ExternalElectronicSignerField
      End Get
    End Property
    Private Shared _ExternalElectronicSignerField As Field
    Private Shared _IsLoadedExternalElectronicSignerField As Boolean = False

    ''' <summary>
    ''' Any type without a Case returns Nothing, which for an enum return type is the Images value
    ''' 0.
    ''' </summary>
    Public Shared Function ImageByType(ByVal baseFieldType As BaseFieldType) As GartaNia.Fundamentals.Enums.Images
      Select Case baseFieldType
        Case BaseFieldType.Boolean
          Return GartaNia.Fundamentals.Enums.Images.Control_Boolean
        Case BaseFieldType.Enumerationvalue
          Return GartaNia.Fundamentals.Enums.Images.Control_Enumeration
        Case BaseFieldType.DateTime
          Return GartaNia.Fundamentals.Enums.Images.Control_DateTime
        Case BaseFieldType.Double
          Return GartaNia.Fundamentals.Enums.Images.Control_Double
        Case BaseFieldType.Integer
          Return GartaNia.Fundamentals.Enums.Images.Control_Integer
        Case BaseFieldType.MultiLineText
          Return GartaNia.Fundamentals.Enums.Images.Control_MultiLineText
        Case BaseFieldType.Partpicker
          Return GartaNia.Fundamentals.Enums.Images.Control_Partpicker
        Case BaseFieldType.RadioButtons
          Return GartaNia.Fundamentals.Enums.Images.Control_RadioButtons
        Case BaseFieldType.Text
          Return GartaNia.Fundamentals.Enums.Images.Control_Text
        Case BaseFieldType.GroupManager
          Return GartaNia.Fundamentals.Enums.Images.Control_Group
        Case BaseFieldType.UserPicker
          Return GartaNia.Fundamentals.Enums.Images.Control_UserPicker
        Case BaseFieldType.Link
          Return GartaNia.Fundamentals.Enums.Images.Control_Link
        Case BaseFieldType.ContactPicker
          Return GartaNia.Fundamentals.Enums.Images.Control_ContactPicker
        Case BaseFieldType.ItemSelector
          Return GartaNia.Fundamentals.Enums.Images.Control_ItemSelector
        Case BaseFieldType.Grid
          Return GartaNia.Fundamentals.Enums.Images.Control_Grid
        Case BaseFieldType.Formula
          Return GartaNia.Fundamentals.Enums.Images.Control_Formula
        Case BaseFieldType.ExternalLookup
          Return GartaNia.Fundamentals.Enums.Images.Control_ExternalLookup
        Case BaseFieldType.SuperGrid
          Return GartaNia.Fundamentals.Enums.Images.Control_SuperGrid
        Case BaseFieldType.Attachment
          Return GartaNia.Fundamentals.Enums.Images.Control_Attachment
        Case Else
          Return Nothing
      End Select
    End Function

    ''' <summary>
    ''' Compares against five fixed names without regard to case. fieldName must not be Nothing
    ''' because ToLower is called on it. The two extra names that LoadByType also keeps are not
    ''' recognised here.
    ''' </summary>
    Public Shared Function IsOutlookField(ByVal fieldName As String) As Boolean
      Return fieldName.ToLower = "outlookfrom" OrElse fieldName.ToLower = "outlookto" OrElse fieldName.ToLower = "outlookcc" OrElse fieldName.ToLower = "outlookbcc" OrElse fieldName.ToLower = "outlooksubject"
    End Function

    ''' <summary>
    ''' Searches for the label matching the builtInFieldName. If it is found - it returns the label for the builtIvVield. If it is not found - it returns nothing.
    ''' </summary>
    ''' <param name="builtInFieldName"></param>
    Public Shared Function GetLabelByBuiltInField(ByVal builtInFieldName As String) As String
      ' Matches enum member names without regard to case, so "document_name" resolves like
      ' "Document_Name". An exception from the enum overload for a member without a Case passes
      ' straight through, and no match returns Nothing.
      For Each item As BuiltInField In [Enum].GetValues(GetType(BuiltInField))
        If builtInFieldName.ToLower = item.ToString.ToLower Then
          Return GetLabelByBuiltInField(item)
        End If
      Next
      Return Nothing
    End Function

    ''' <summary>
    ''' Exact member names are tried first, and the contract-system aliases below only when no name
    ''' matches. With no match the function returns Nothing, which for this non-nullable return type
    ''' is the BuiltInField zero value.
    ''' </summary>
    Public Shared Function GetBuiltInFieldEnumValueFromString(ByVal builtInFieldName As String) As BuiltInField
      For Each item As BuiltInField In [Enum].GetValues(GetType(BuiltInField))
        If builtInFieldName.ToLower = item.ToString.ToLower Then
          Return item
        End If
      Next

      ' This part of code is needed to solve problem in case the field name is changed in the contract system (e.g. the values for the field DV_ContractState are changed)
      If builtInFieldName.ToLower = MicrosoftOfficeProperty.GartaniaBuiltInField.DV_ContractState.ToString.ToLower Then
        Return Enums.Designer.BuiltInField.GDPR_Status
      ElseIf builtInFieldName.ToLower = MicrosoftOfficeProperty.GartaniaBuiltInField.DV_ContractOwnerDrift.ToString.ToLower Then
        Return Enums.Designer.BuiltInField.Documentation
      ElseIf builtInFieldName.ToLower = MicrosoftOfficeProperty.GartaniaBuiltInField.DV_ContractManager.ToString.ToLower Then
        Return Enums.Designer.BuiltInField.Responsible_Employee
      ElseIf builtInFieldName.ToLower = MicrosoftOfficeProperty.GartaniaBuiltInField.DV_Contract.ToString.ToLower Then
        Return Enums.Designer.BuiltInField.File_Contract_Key
      ElseIf builtInFieldName.ToLower = MicrosoftOfficeProperty.GartaniaBuiltInField.DV_ContractOwner.ToString.ToLower Then
        Return Enums.Designer.BuiltInField.Personal_Representative
      End If

      Return Nothing
    End Function

    ''' <summary>
    ''' Returns the label key of a built-in field
    ''' </summary>
    ''' <param name="builtInField"></param>
    Public Shared Function GetLabelByBuiltInField(ByVal builtInField As BuiltInField) As String
      ' Returns a label key that callers translate with Label.GetLabel. Most keys start with "@",
      ' but None gives String.Empty and General_SigningProfileName gives plain text. Any member
      ' without a Case throws, so each new BuiltInField member needs a matching Case here.
      Select Case builtInField
        Case BuiltInField.Document_Number : Return "@General_Number2"
        Case BuiltInField.Document_Name : Return "@General_Name"
        Case BuiltInField.Document_Created : Return "@General_Created"
        Case BuiltInField.Document_CreatedBy : Return "@General_CreatedBy"
        Case BuiltInField.Document_LastEdited : Return "@General_LastEdited"
        Case BuiltInField.Document_LastEditedBy : Return "@General_LastEditedBy"
        Case BuiltInField.Document_DocumentCount : Return "@Document_DocumentCount"
        Case BuiltInField.Document_ProjectNumber : Return "@document_number"
        Case BuiltInField.Document_ProjectName : Return "@document_documenttitle"
        Case BuiltInField.Document_HasAttachment : Return "@Property_HasAttachment"
        Case BuiltInField.Document_CheckedOutTo : Return "@Document_CheckedOutTo"
        Case BuiltInField.Document_DocumentStore : Return "@Document_DocumentStore"
        Case BuiltInField.Document_DocumentDirection : Return "@Document_DocumentType"
        Case BuiltInField.Document_DocumentType : Return "@Type_File"
        Case BuiltInField.Propose_DocumentTemplateName : Return "@DNWE_TemplateName"
        Case BuiltInField.Propose_TemplateNumber : Return "@General_TemplateNumber"
        Case BuiltInField.Propose_TemplateVersion : Return "@General_TemplateVersion"

        Case BuiltInField.Attachment_Created : Return "@General_Created"
        Case BuiltInField.Attachment_Checkout : Return "@General_CheckOut"
        Case BuiltInField.Attachment_PictureDateTaken : Return "@General_DateTaken"
        Case BuiltInField.Attachment_CreatedBy : Return "@General_CreatedBy"
        Case BuiltInField.Attachment_LastEdited : Return "@General_LastEdited"
        Case BuiltInField.Attachment_LastEditedBy : Return "@General_LastEditedBy"


        Case BuiltInField.Searching_File_Number : Return "@File_FileNumber"
        Case BuiltInField.Searching_File_Name : Return "@File_FileTitle"
        Case BuiltInField.Searching_Journal_Journal_Type : Return "@Journal_Items"
        Case BuiltInField.Searching_Journal_Journal_Number : Return "@Journal_Items"
        Case BuiltInField.Searching_Software_License_Part_Type : Return "@Parts_Parts"
        Case BuiltInField.Searching_Software_License_Part_Number : Return "@Parts_Parts"
        Case BuiltInField.Searching_Attachment_FileSize : Return "@General_FileSize"
        Case BuiltInField.Searching_Attachment_Created : Return "@General_Created"
        Case BuiltInField.Searching_Attachment_CreatedBy : Return "@General_CreatedBy"
        Case BuiltInField.Searching_Task_Details_Subject : Return "@task_subject"
        Case BuiltInField.Searching_Task_Details_TaskType : Return "@General_Conversation"
        Case BuiltInField.Searching_Task_Details_TaskTypeText : Return "@task_tasktype"
        Case BuiltInField.Searching_Task_Details_DueDate : Return "@general_duedate"
        Case BuiltInField.Searching_Task_Details_StartDate : Return "@task_startdate"
        Case BuiltInField.Searching_Task_Details_Status : Return "@task_status"
        Case BuiltInField.Searching_Task_Details_Priority : Return "@task_priority"
        Case BuiltInField.Searching_Task_Details_Fulfilled : Return "@General_Fulfilled"
        Case BuiltInField.Searching_Task_Details_AssignedTo : Return "@task_assignedto"
        Case BuiltInField.Searching_Task_Details_FinishDate : Return "@task_finishdate"
        Case BuiltInField.Searching_Task_Details_TotalWork : Return "@task_totalwork"
        Case BuiltInField.Searching_Task_Details_ActualWork : Return "@task_actualwork"
        Case BuiltInField.Searching_Task_Details_Companies : Return "@general_companies"
        Case BuiltInField.Searching_Task_Details_Kilometers : Return "@task_kilometers"
        Case BuiltInField.Searching_Task_Details_PaymentInformation : Return "@task_paymentinformation"
        Case BuiltInField.Searching_Task_Details_ListOfReminders : Return "@Notification_ListOfReminders"
        Case BuiltInField.Searching_Task_Details_SendReminderToAssignedTo : Return "@task_sendremindertoassignedto"
        Case BuiltInField.Searching_Task_Details_SendReminderToSelf : Return "@task_sendremindertoself"
        Case BuiltInField.Searching_Task_Details_DocumentType : Return "@General_DocumentType"
        Case BuiltInField.DNWE_FILLDOCUMENTTITLE : Return "@Settings_FillDocumentTitle"
        Case BuiltInField.DNWE_DISABLEMERGE : Return "@merge_disablemerge"
        Case BuiltInField.OpenDocumentForPublishing : Return "@General_Published"
        Case BuiltInField.OpenDocumentForPublishingBy : Return "@General_PublishedBy"
        Case BuiltInField.Document_Status : Return "@Document_Status"
        Case BuiltInField.File_Status : Return "@File_Status"
        Case BuiltInField.General_StatusChanged : Return "@Generla_StatusChanged"
        Case BuiltInField.General_StatusChangedBy : Return "@General_StatusChangedBy"


        Case BuiltInField.None : Return String.Empty

        Case BuiltInField.Addressbook_Addresses : Return "@AddressBook_Addresses"
        Case BuiltInField.Addressbook_Company : Return "@general_companies"
        Case BuiltInField.Addressbook_EMail : Return "@Adressbook_EMailAdresses"
        Case BuiltInField.Addressbook_FullName : Return "@AddressBook_DisplayName"
        Case BuiltInField.Addressbook_Persons : Return "@AddressBook_Persons"
        Case BuiltInField.Addressbook_Phone : Return "@General_Phone"
        Case BuiltInField.Addressbook_URL : Return "@General_URL"
        Case BuiltInField.Addressbook_FirstName : Return "@AddressBook_FirstName"
        Case BuiltInField.Addressbook_LastName : Return "@AddressBook_LastName"
        Case BuiltInField.Addressbook_AddressBookType : Return "@General_ViewName"

        Case BuiltInField.Company_Name : Return "@General_Name"
        Case BuiltInField.Company_Created : Return "@General_Created"
        Case BuiltInField.Company_CreatedBy : Return "@General_CreatedBy"
        Case BuiltInField.Company_LastEdited : Return "@General_LastEdited"
        Case BuiltInField.Company_LastEditedBy : Return "@General_LastEditedBy"
        Case BuiltInField.Company_Account : Return "@General_Account"
        Case BuiltInField.Company_CVRNumber : Return "@scan_cvr"
        Case BuiltInField.Company_ExpirationDate : Return "@General_InvoiceStatus"

        Case BuiltInField.Delimiter : Return "@ModelFormDesigner_Delimiter"
        Case BuiltInField.Information : Return "@General_Information"
        Case BuiltInField.LinkButton : Return "@general_linkbutton"
        Case BuiltInField.MirrorField : Return "@General_MirrorField"
        Case BuiltInField.Outlook_Report : Return "@General_Report"

        Case BuiltInField.Registration_Created : Return "@General_Created"
        Case BuiltInField.Registration_CreatedBy : Return "@General_CreatedBy"
        Case BuiltInField.Registration_LastEdited : Return "@General_LastEdited"
        Case BuiltInField.Registration_LastEditedBy : Return "@General_LastEditedBy"

        Case BuiltInField.MailList : Return "@General_MailList"
        Case BuiltInField.DailyMail : Return "@General_DailyMail"

        Case BuiltInField.General_CaseDescription : Return "@general_description"
        Case BuiltInField.General_DocumentDescription : Return "@general_description"
        Case BuiltInField.ExternalPublish : Return "@ExternalPublish_ExternalPublish"
        Case BuiltInField.ExternalPublishSitePath : Return "@ExternalPublish_ExternalPublishSitePath"
        ' The key depends on the license of Provider.SharedOnlineProvider, not on any provider
        ' passed by the caller.
        Case BuiltInField.LoginName

          Dim isRequest_Contract_Manager_Enabled As Boolean = False

          ' When there is no shared online provider, or it does not use a logged user, no license
          ' is read and the General_Account key is returned.
          If (Not Provider.SharedOnlineProvider Is Nothing AndAlso Provider.SharedOnlineProvider.LoggedUserUsed) Then
            Dim onlineProvider As Provider = Provider.SharedOnlineProvider
            Dim lic As License.License
            Dim keyInvalidCode As License.License.TypeCorrectLicenseKey = License.License.TypeCorrectLicenseKey.Unknown
            Dim keyInvalidText As String = String.Empty
            ' GetLicense reports problems through the two ByRef values, which are not inspected
            ' here. Only a returned license that has the Request_Contract_Manager module switches
            ' the key to "@general_loginname".
            lic = License.License.GetLicense(onlineProvider, keyInvalidCode, keyInvalidText)

            If Not lic Is Nothing Then
              If lic.HasModule(License.LicenseType.Request_Contract_Manager) Then
                isRequest_Contract_Manager_Enabled = True
              End If
            End If
          End If

          If isRequest_Contract_Manager_Enabled Then
            Return "@general_loginname"
          Else
            Return "@General_Account"
          End If


        Case BuiltInField.UserSync_Address : Return "@AddressBook_Addresses" 'Temp translation
        Case BuiltInField.UserSync_Company : Return "@AddressBook_Company"
        Case BuiltInField.UserSync_Department : Return "@General_Department"
        Case BuiltInField.UserSync_Description : Return "@File_Description"
        Case BuiltInField.UserSync_Office : Return "@UserSync_Office"
        Case BuiltInField.UserSync_Domain : Return "@General_Domain"
        Case BuiltInField.UserSync_Email : Return "@AddressBook_EmailAddresses"
        Case BuiltInField.UserSync_FirstName : Return "@AddressBook_FirstName"
        Case BuiltInField.UserSync_Groups : Return "@General_Groups"
        Case BuiltInField.UserSync_HomeDirectory : Return "@General_HomeDirectory"
        Case BuiltInField.UserSync_Initials : Return "@PropertField_Initials"
        Case BuiltInField.UserSync_LastName : Return "@AddressBook_LastName"
        Case BuiltInField.UserSync_Manager : Return "@Property_Manager"
        Case BuiltInField.UserSync_Phone : Return "@General_Phone"
        Case BuiltInField.UserSync_Profile : Return "@GartaNiaControl_FormTitle"
        Case BuiltInField.UserSync_UserName : Return "@General_Username"
        Case BuiltInField.UserSync_WebPage : Return "@General_WebPage"
        Case BuiltInField.General_CaseKey : Return "@Contract_Key"
        Case BuiltInField.UserSync_Position : Return "@General_Position"

        Case BuiltInField.MirrorField_Information : Return "@Search_Relevance"
        Case BuiltInField.MirrorField_Attachment_Icons : Return "@Search_Icon"
        Case BuiltInField.MirrorField_Name : Return "@General_Name"
        Case BuiltInField.MirrorField_Number2 : Return "@general_number2"
        Case BuiltInField.MirrorField_Title : Return "@general_title"
        Case BuiltInField.MirrorField_Created : Return "@general_created"
        Case BuiltInField.MirrorField_CreatedBy : Return "@general_createdby"
        Case BuiltInField.MirrorField_LastEdited : Return "@general_lastedited"
        Case BuiltInField.MirrorField_LastEditedBy : Return "@general_lasteditedby"
        Case BuiltInField.General_Items, BuiltInField.MirrorField_Journal_Type : Return "@journal_items"
        Case BuiltInField.MirrorField_ParentType, BuiltInField.MirrorField_Part_Type : Return "@parts_parts"
        Case BuiltInField.MirrorField_Status : Return "@general_status"
        Case BuiltInField.MirrorField_Description : Return "@general_description"
        Case BuiltInField.MirrorField_DocumentDirection : Return "@Type_File"
        Case BuiltInField.MirrorField_StateIcons : Return "@General_StateIcons"

        Case BuiltInField.ConfidentialContactPhone : Return "@Labels_Keyword"

        Case BuiltInField.Picture : Return "@General_Picture"
        Case BuiltInField.AbsoluteParentPath : Return "@General_CreationPath"
        Case BuiltInField.General_Attachment : Return "@general_attachment"
        Case BuiltInField.General_Created : Return "@general_created"
        Case BuiltInField.General_CreatedBy : Return "@general_createdby"
        Case BuiltInField.General_Description : Return "@general_description"
        Case BuiltInField.General_Icons : Return "@search_icon"
        Case BuiltInField.General_LastEdited : Return "@general_lastedited"
        Case BuiltInField.General_LastEditedBy : Return "@general_lasteditedby"
        Case BuiltInField.General_Name : Return "@general_name"
        Case BuiltInField.General_Number : Return "@general_number2"
        Case BuiltInField.General_OpenForPublishing : Return "@general_published"
        Case BuiltInField.General_OpenForPublishingBy : Return "@general_publishedby"
        Case BuiltInField.General_Status : Return "@general_status"
        Case BuiltInField.General_Type : Return "@General_DocCategoryOrCaseType"
        Case BuiltInField.General_Version : Return "@general_version"
        Case BuiltInField.General_StateIcons : Return "@General_StateIcons"
        Case BuiltInField.General_HasWebPage : Return "@General_HasWebPage"
        Case BuiltInField.General_EnableProjectArchiving, BuiltInField.General_EnableFileArchiving, BuiltInField.Document_EnableDocumentArchiving : Return "@General_EnableArchiving"
        Case BuiltInField.General_PDCode, BuiltInField.Document_PDCode, BuiltInField.General_PDCode_FileType : Return "@General_DiscardingCode"
        Case BuiltInField.infoMail_responsible : Return "@general_responsible"
        Case BuiltInField.infoMail_maillisttype : Return "@general_maillisttype"
        Case BuiltInField.infoMail_maillistsender : Return "@maillist_sender"
        Case BuiltInField.infoMail_attention : Return "@general_attention"
        Case BuiltInField.infoMail_copyTo : Return "@general_copyto"
        Case BuiltInField.infoMail_group : Return "@general_group"

        Case BuiltInField.General_PDDate : Return "@General_DiscardingDate"
        Case BuiltInField.General_DocumentDeliveryType : Return "@General_DocumentDeliveryType"

        Case BuiltInField.General_CPR : Return "@DNWE_CPR"
        Case BuiltInField.General_DefaultPage : Return "@General_DefaultPage"
        Case BuiltInField.General_JournalItem_JournalDate, BuiltInField.MirrorField_JournalDate, BuiltInField.Searching_Journal_JournalDate : Return "@General_JournalDate"
        Case BuiltInField.General_Task_FinishDate, BuiltInField.MirrorField_FinishDate, BuiltInField.Searching_Task_Details_OverdueDate : Return "@Task_FinishDate"
        Case BuiltInField.Custom_Field_None : Return "@General_Identify"
        Case BuiltInField.Custom_Field_Subjects : Return "@General_Subjects"
        Case BuiltInField.MirrorField_ActivityList : Return "@Property_ActivityList"
        Case BuiltInField.General_MultpleNearestOU : Return "@Property_NearestOUName"
        Case BuiltInField.SKI_AccountPicker : Return "@SKI_AccountPicker"
        Case BuiltInField.General_PrimaryDepartment : Return "@AddressBook_PrimaryDepartment"
        Case BuiltInField.MirrorField_Localization : Return "@General_Localization"

        Case BuiltInField.General_ContainerEmailDirection : Return "@General_DocumentDirection" 'Temp translation for document direction
        Case BuiltInField.General_PublicAccess : Return "@General_PublicAccess"
        Case BuiltInField.General_AgendaItem : Return "@Agenda_AgendaItem"
        Case BuiltInField.General_AgendaItemAttachments : Return "@Agenda_ItemAttachments"
        Case BuiltInField.General_AgendaItemHistory : Return "@Agenda_ItemHistory"
        Case BuiltInField.General_Account : Return "@general_account"
        Case BuiltInField.General_Address : Return "@usersync_address"
        Case BuiltInField.General_CPRNumber : Return "@dnwe_cpr"
        Case BuiltInField.General_CVRNumber : Return "@scan_cvr"
        Case BuiltInField.General_EmailAddress : Return "@addressbook_email"
        Case BuiltInField.General_Phone : Return "@scan_phone"
        Case BuiltInField.General_URL : Return "@general_url"
        Case BuiltInField.General_Company : Return "@addressbook_company"
        Case BuiltInField.General_Person : Return "@general_person"
        Case BuiltInField.General_LastName : Return "@addressbook_lastname"
        Case BuiltInField.General_FirstName : Return "@addressbook_firstname"
        Case BuiltInField.General_Position : Return "@general_position"
        Case BuiltInField.General_Status : Return "@general_status"
        Case BuiltInField.General_Comment : Return "@general_comment"

        Case BuiltInField.General_ContainerEmailDirection : Return "@general_documentdirection"
        Case BuiltInField.General_SupportedCurrency : Return "@scan_currency"
        Case BuiltInField.General_AdditionalComment : Return "@General_Comment"
        Case BuiltInField.General_SigningProfileName : Return "Signature profile"

        Case Else
          ' Reached for any member without a Case above, and the message includes that member's
          ' name.
          Throw New Exception(String.Format("Not implemented case for builtInField {0}", builtInField))

      End Select
    End Function

    ''' <summary>
    ''' Only SenderName has a label key; every other ColumnViewDedicatedField value throws.
    ''' </summary>
    Public Shared Function GetLabelByExplorerViewField(ByVal field As ColumnViewDedicatedField) As String
      Select Case field
        Case ColumnViewDedicatedField.SenderName
          Return "@Field_SenderName"
        Case Else
          Throw New Exception(String.Format("Not implemented case for ColumnViewDedicatedField {0}", field))
      End Select
    End Function
    ''' <summary>
    ''' Returns the shared list built by FillBuiltInFieldForParentFileNameEnumItemDict. On first use
    ''' that call also fills the translated-label dictionary with the given provider, and the same
    ''' list instance is returned to every caller.
    ''' </summary>
    Public Shared ReadOnly Property BuiltInFieldForMirrorFieldsOfFile(provider As Provider) As List(Of BuiltInField)
      Get
        If _BuiltInFieldForMirrorFieldsOfFile Is Nothing Then
          FillBuiltInFieldForParentFileNameEnumItemDict(provider)
        End If

        Return _BuiltInFieldForMirrorFieldsOfFile
      End Get
    End Property
    Private Shared _BuiltInFieldForMirrorFieldsOfFile As List(Of BuiltInField)

    ''' <summary>
    ''' Works like BuiltInFieldForMirrorFieldsOfFile, but for the contact picker list and its
    ''' dictionary.
    ''' </summary>
    Public Shared ReadOnly Property BuiltInFieldForMirrorFieldsOfContact(provider As Provider) As List(Of BuiltInField)
      Get
        If _BuiltInFieldForMirrorFieldsOfContact Is Nothing Then
          FillBuiltInFieldForContactNameEnumItemDict(provider)
        End If

        Return _BuiltInFieldForMirrorFieldsOfContact
      End Get
    End Property
    Private Shared _BuiltInFieldForMirrorFieldsOfContact As List(Of BuiltInField)

    ''' <summary>
    ''' Keys are translated label texts, not enum names. They are in the language of the provider
    ''' used for the first fill and are not refilled while the dictionary has entries.
    ''' </summary>
    Private Shared BuiltInFieldOfFileNameEnumItemDict As Dictionary(Of String, BuiltInField)
    Private Shared BuiltInFieldOfContactNameEnumItemDict As Dictionary(Of String, BuiltInField)

    ''' <summary>
    ''' Find the BuildField in the desired Property by name. It depends of sourceParentField.
    ''' </summary>
    ''' <param name="nameOfBuiltInField">Name of the wanted BuiltinField</param>
    ''' <param name="sourceParentField">The sourceParentField from Property</param>
    ''' <returns>BuiltInFieldEnum</returns>
    Public Shared Function StringToBaseFieldType(provider As Provider, nameOfBuiltInField As String, sourceParentField As Model.Designer.MirrorExistingField.SourceParentField) As BuiltInField?
      ' Returns Nullable, where Nothing means no match. The first Select fills the dictionary for
      ' the requested source before the lookup. Any other source value skips both Selects, and the
      ' function returns Nothing.
      Select Case sourceParentField
        Case Model.Designer.MirrorExistingField.SourceParentField.ParentFields
          If BuiltInFieldOfFileNameEnumItemDict Is Nothing OrElse BuiltInFieldOfFileNameEnumItemDict.Count = 0 Then
            FillBuiltInFieldForParentFileNameEnumItemDict(provider)
          End If

        Case Model.Designer.MirrorExistingField.SourceParentField.ContactPicker
          If BuiltInFieldOfContactNameEnumItemDict Is Nothing OrElse BuiltInFieldOfContactNameEnumItemDict.Count = 0 Then
            FillBuiltInFieldForContactNameEnumItemDict(provider)
          End If

      End Select

      ' Checked after the fill, so even a call with an empty name fills the dictionary.
      If String.IsNullOrEmpty(nameOfBuiltInField) Then
        Return Nothing
      End If

      Select Case sourceParentField
        Case Model.Designer.MirrorExistingField.SourceParentField.ParentFields
          'BuiltInFieldOfFileNameEnumItemDict uses only this labels
          If BuiltInFieldOfFileNameEnumItemDict.ContainsKey(nameOfBuiltInField) Then
            Return BuiltInFieldOfFileNameEnumItemDict(nameOfBuiltInField)
          Else
            Return Nothing
          End If

        Case Model.Designer.MirrorExistingField.SourceParentField.ContactPicker
          'BuiltInFieldOfContactNameEnumItemDict uses only this labels
          If BuiltInFieldOfContactNameEnumItemDict.ContainsKey(nameOfBuiltInField) Then
            Return BuiltInFieldOfContactNameEnumItemDict(nameOfBuiltInField)
          Else
            Return Nothing
          End If
      End Select
    End Function

    ''' <summary>
    ''' Builds the list only when it is missing or empty, then adds each member's translated label.
    ''' Labels already present are skipped, so calling this again with the same language adds
    ''' nothing.
    ''' </summary>
    Private Shared Sub FillBuiltInFieldForParentFileNameEnumItemDict(provider As Provider)
      ' List order decides which member keeps a translated text shared by two members, because the
      ' first one added owns the key.
      If _BuiltInFieldForMirrorFieldsOfFile Is Nothing OrElse _BuiltInFieldForMirrorFieldsOfFile.Count = 0 Then
        _BuiltInFieldForMirrorFieldsOfFile = New List(Of BuiltInField)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.Document_Name)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.Document_Number)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.Document_DocumentCount)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.Document_CreatedBy)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.Document_Created)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.Document_LastEditedBy)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.Document_LastEdited)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.Searching_Journal_Journal_Type)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.Searching_Software_License_Part_Type)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.File_Status)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.General_StatusChanged)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.General_StatusChangedBy)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.General_CaseDescription)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.General_EnableFileArchiving)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.General_JournalItem_JournalDate)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.Document_DocumentType)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.General_Task_FinishDate)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.Custom_Field_None)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.Custom_Field_Subjects)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.MirrorField_ActivityList)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.General_MultpleNearestOU)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.SKI_AccountPicker)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.General_PrimaryDepartment)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.Picture)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.General_PublicAccess)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.General_SupportedCurrency)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.General_PDCode)
        _BuiltInFieldForMirrorFieldsOfFile.Add(BuiltInField.General_PDDate)
      End If

      ' The dictionary is created once here and never cleared.
      If BuiltInFieldOfFileNameEnumItemDict Is Nothing Then
        BuiltInFieldOfFileNameEnumItemDict = New Dictionary(Of String, BuiltInField)
      End If

      For Each builtInFieldItem As Enums.Designer.BuiltInField In _BuiltInFieldForMirrorFieldsOfFile
        AddBuiltInFieldOfFileNameEnumItemDict(provider, builtInFieldItem)
      Next
    End Sub

    ''' <summary>
    ''' Follows the same steps as FillBuiltInFieldForParentFileNameEnumItemDict, using the contact
    ''' member list and the contact dictionary.
    ''' </summary>
    Private Shared Sub FillBuiltInFieldForContactNameEnumItemDict(provider As Provider)
      If _BuiltInFieldForMirrorFieldsOfContact Is Nothing OrElse _BuiltInFieldForMirrorFieldsOfContact.Count = 0 Then
        _BuiltInFieldForMirrorFieldsOfContact = New List(Of BuiltInField)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.Addressbook_Addresses)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.Addressbook_EMail)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.Addressbook_Company)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.Addressbook_FullName)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.Addressbook_Persons)

        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.Addressbook_Phone)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.Addressbook_URL)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.Company_Account)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.Registration_Created)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.Registration_CreatedBy)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.Registration_LastEdited)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.Registration_LastEditedBy)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.Picture)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.Company_CVRNumber)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.Addressbook_FirstName)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.Addressbook_LastName)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.Addressbook_AddressBookType)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.General_CPR)
        _BuiltInFieldForMirrorFieldsOfContact.Add(BuiltInField.UserSync_Position)
      End If

      If BuiltInFieldOfContactNameEnumItemDict Is Nothing Then
        BuiltInFieldOfContactNameEnumItemDict = New Dictionary(Of String, BuiltInField)
      End If

      For Each builtInFieldItem As Enums.Designer.BuiltInField In _BuiltInFieldForMirrorFieldsOfContact
        AddBuiltInFieldOfContactNameEnumItemDict(provider, builtInFieldItem)
      Next
    End Sub

    Private Shared Sub AddBuiltInFieldOfFileNameEnumItemDict(provider As Provider, builtInFieldItem As Enums.Designer.BuiltInField)
      ' The raw key comes from GetLabelByBuiltInField, so a member without a Case there makes the
      ' whole fill throw.
      Dim labelOfItem As String = GetLabelByBuiltInField(builtInFieldItem)

      'To improve searching the item that should be once translated one at time and store as string
      If Not String.IsNullOrEmpty(labelOfItem) AndAlso labelOfItem.StartsWith("@") Then
        labelOfItem = GartaNia.Fundamentals.Label.GetLabel(labelOfItem, provider)
      End If

      'In order to protect Add function for errors
      If Not String.IsNullOrEmpty(labelOfItem) AndAlso Not BuiltInFieldOfFileNameEnumItemDict.ContainsKey(labelOfItem) Then
        BuiltInFieldOfFileNameEnumItemDict.Add(labelOfItem, builtInFieldItem)
      End If
    End Sub

    ''' <summary>
    ''' Does the same as AddBuiltInFieldOfFileNameEnumItemDict but writes into the contact
    ''' dictionary, with the same first-wins rule for equal texts.
    ''' </summary>
    Private Shared Sub AddBuiltInFieldOfContactNameEnumItemDict(provider As Provider, builtInFieldItem As Enums.Designer.BuiltInField)
      Dim labelOfItem As String = GetLabelByBuiltInField(builtInFieldItem)

      'To improve searching the item that should be translated one at time and store as string
      If Not String.IsNullOrEmpty(labelOfItem) AndAlso labelOfItem.StartsWith("@") Then
        labelOfItem = GartaNia.Fundamentals.Label.GetLabel(labelOfItem, provider)
      End If

      'In order to protect Add function for errors
      If Not String.IsNullOrEmpty(labelOfItem) AndAlso Not BuiltInFieldOfContactNameEnumItemDict.ContainsKey(labelOfItem) Then
        BuiltInFieldOfContactNameEnumItemDict.Add(labelOfItem, builtInFieldItem)
      End If
    End Sub

    Public Shared Function GetLabelByBasicObjectBuiltInField(ByVal builtInField As BuiltInField) As String
      Select Case builtInField
        Case BuiltInField.Document_Status : Return "@Document_Status"
        Case BuiltInField.File_Status : Return "@General_FileStatus"
        Case BuiltInField.General_DocumentDescription : Return "@General_DocumentDescription"
        Case BuiltInField.General_CaseDescription : Return "@General_ProjectDescription"
        Case Else : Return GetLabelByBuiltInField(builtInField)
      End Select
    End Function

    ''' <summary>
    ''' A collection of basetypes which are supported as parent DataFields for agents and userscripts.
    ''' </summary>
    Public Shared ReadOnly Property BaseFieldTypeListForParentFields As List(Of BaseFieldType)
      Get
        ' Built once and shared. The same List instance is returned on each call, so a caller that
        ' edits it changes what later callers see.
        If _BaseFieldTypeListForParentFields Is Nothing Then
          _BaseFieldTypeListForParentFields = New List(Of BaseFieldType)
          _BaseFieldTypeListForParentFields.AddRange(New BaseFieldType() {BaseFieldType.Boolean,
                                                BaseFieldType.Enumerationvalue,
                                                BaseFieldType.DateTime,
                                                BaseFieldType.Double,
                                                BaseFieldType.ExternalLookup,
                                                BaseFieldType.Formula,
                                                BaseFieldType.Grid,
                                                BaseFieldType.Integer,
                                                BaseFieldType.MultiLineText,
                                                BaseFieldType.RadioButtons,
                                                BaseFieldType.Text,
                                                BaseFieldType.GroupManager,
                                                BaseFieldType.UserPicker,
                                                BaseFieldType.Partpicker,
                                                BaseFieldType.ItemSelector,
                                                BaseFieldType.Link
            })
        End If
        Return _BaseFieldTypeListForParentFields
      End Get
    End Property
    Private Shared _BaseFieldTypeListForParentFields As List(Of BaseFieldType)

    ''' <summary>
    ''' Built the same way as BaseFieldTypeListForParentFields but without Formula, giving 15 types
    ''' instead of 16, and shared in the same way.
    ''' </summary>
    Public Shared ReadOnly Property BaseFieldTypeListForContactPicker As List(Of BaseFieldType)
      Get
        If _BaseFieldTypeListForContactPicker Is Nothing Then
          _BaseFieldTypeListForContactPicker = New List(Of BaseFieldType)
          _BaseFieldTypeListForContactPicker.AddRange(New BaseFieldType() {BaseFieldType.Boolean,
                                                BaseFieldType.Enumerationvalue,
                                                BaseFieldType.DateTime,
                                                BaseFieldType.Double,
                                                BaseFieldType.ExternalLookup,
                                                BaseFieldType.Grid,
                                                BaseFieldType.Integer,
                                                BaseFieldType.MultiLineText,
                                                BaseFieldType.RadioButtons,
                                                BaseFieldType.Text,
                                                BaseFieldType.GroupManager,
                                                BaseFieldType.UserPicker,
                                                BaseFieldType.Partpicker,
                                                BaseFieldType.ItemSelector,
                                                BaseFieldType.Link
            })
        End If
        Return _BaseFieldTypeListForContactPicker
      End Get
    End Property
    Private Shared _BaseFieldTypeListForContactPicker As List(Of BaseFieldType)

    ''' <summary>
    ''' Public factory for a field with the default Type. It rejects a Nothing provider, which the
    ''' Friend constructor does not check.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider) As Field
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New Field(provider)
    End Function

    Public Shared Function LoadMirrorField(ByVal provider As Provider) As Field
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.MetaForms_Field.LoadMirrorField()
    End Function

    ''' <summary>
    ''' A fieldId of 0 returns Nothing before the provider is checked, so (Nothing, 0) returns
    ''' Nothing. A negative id throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function LoadByFieldId(ByVal provider As Provider, ByVal fieldId As Integer) As Field
      If fieldId = 0 Then Return Nothing
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      If fieldId <= 0 Then Throw New ArgumentOutOfRangeException("fieldId", fieldId, "The parameter have a value above 0")
      Return provider.MetaForms_Field.LoadByFieldId(fieldId)
    End Function
    ''' <summary>
    ''' Short form that passes includeOutlook as False.
    ''' </summary>
    Public Shared Function LoadByType(ByVal provider As Provider, ByVal type As BaseFieldType) As GartaNiaObjectList(Of Field)
      Return LoadByType(provider, type, False)
    End Function
    ''' <summary>
    ''' Loads all fields of the specific type
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <param name="type"></param>
    ''' <param name="includeOutlook">A value indicating if the Outlook fields should be loaded as well. If false they are not included, if true only by name '
    ''' specified additional Outlook fields (e.g. outlookbcc, ...) are loaded.
    ''' </param>
    Public Shared Function LoadByType(ByVal provider As Provider, ByVal type As BaseFieldType, ByVal includeOutlook As Boolean) As GartaNiaObjectList(Of Field)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Dim fieldList As GartaNiaObjectList(Of Field)
      ' The Outlook type is served by two provider loads, Text and DateTime, whose results are
      ' merged and then filtered by name below. Any other type needs a single load.
      If type = BaseFieldType.Outlook Then
        fieldList = provider.MetaForms_Field.LoadByType(BaseFieldType.Text, includeOutlook)
        fieldList.AddRange(provider.MetaForms_Field.LoadByType(BaseFieldType.DateTime, includeOutlook))
      Else
        fieldList = provider.MetaForms_Field.LoadByType(type, includeOutlook)
      End If

      If type = BaseFieldType.Outlook AndAlso fieldList IsNot Nothing Then
        Dim outlookfieldNames As New List(Of String)
        outlookfieldNames.Add("outlookbcc")
        outlookfieldNames.Add("outlookcc")
        outlookfieldNames.Add("outlookfrom")
        outlookfieldNames.Add("outlooksubject")
        outlookfieldNames.Add("outlookto")
        outlookfieldNames.Add("outlooktofrom")
        outlookfieldNames.Add("outlooksentreceiveddate")

        ' Walks backwards so RemoveAt does not shift items not yet visited. With names [outlookto,
        ' subject, OutlookCC] the loop visits indexes 2, 1 and 0 and removes only index 1, because
        ' names are lowered before the check.
        For ci As Integer = fieldList.Count - 1 To 0 Step -1

          If Not outlookfieldNames.Contains(fieldList(ci).Name.ToLower) Then
            fieldList.RemoveAt(ci)
          End If
        Next
      End If

      Return fieldList
    End Function

    ''' <summary>
    ''' Converts the explorer view and preview Dedicated fields to field objects.
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <param name="type"></param>
    Public Shared Function LoadExplorerViewDedicatedFields(ByVal provider As Provider, ByVal type As BaseFieldType) As GartaNiaObjectList(Of Field)
      ' Every type other than Outlook returns an empty list.
      Dim result As New GartaNiaObjectList(Of Field)

      If type = BaseFieldType.Outlook Then
        result.Add(CreateColumnViewDedicatedField(provider, ColumnViewDedicatedField.SenderName, BaseFieldType.Text))
      End If

      Return result
    End Function

    ''' <summary>
    ''' Returns the dedicated fields whatever the type. LoadByNameList uses this list to append
    ''' dedicated fields that were asked for by name.
    ''' </summary>
    Public Shared Function LoadExplorerViewDedicatedFields(ByVal provider As Provider) As GartaNiaObjectList(Of Field)
      Return New GartaNiaObjectList(Of Field) From {
              CreateColumnViewDedicatedField(provider, ColumnViewDedicatedField.SenderName, BaseFieldType.Text)
        }
    End Function

    ''' <summary>
    ''' The result has FieldId 0 and is not loaded from the provider, so Equals compares such fields
    ''' by Name.
    ''' </summary>
    Private Shared Function CreateColumnViewDedicatedField(ByVal provider As Provider, ByVal columnViewField As ColumnViewDedicatedField, fieldType As BaseFieldType) As Field
      Return New Field(provider, fieldType) With {
      .Name = columnViewField.ToString,
      .Label = GetLabelByExplorerViewField(columnViewField)
      }
    End Function

    Public Shared Function LoadOutlookFields(ByVal provider As Provider) As GartaNiaObjectList(Of Field)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.MetaForms_Field.LoadOutlookFields()
    End Function
    Public Shared Function LoadById(ByVal provider As Provider, ByVal formId As Integer) As GartaNiaObjectList(Of Field)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      If formId <= 0 Then Throw New ArgumentOutOfRangeException("formId", formId, "The parameter have a value above 0")
      ' For a web service provider a clone runs LoadByFormId, and Finally disposes it even when
      ' the load throws. Any other provider is used directly. A formId of zero or less is rejected
      ' above.
      Dim cp As Provider = Nothing
      If TypeOf provider Is GartaNia.Fundamentals.Model.Providers.WebService.Provider Then
        cp = CType(provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider).Clone
      End If
      Dim fieldList As GartaNiaObjectList(Of Field) = Nothing
      Try
        If cp IsNot Nothing Then
          fieldList = cp.MetaForms_Field.LoadByFormId(formId)
        Else
          fieldList = provider.MetaForms_Field.LoadByFormId(formId)
        End If
      Finally
        If cp IsNot Nothing Then cp.Dispose()
      End Try
      cp = Nothing
      Return fieldList
    End Function

    ''' <summary>
    ''' Checks the provider and returns its list unchanged, possibly Nothing. The numeric, archiving
    ''' and search loaders below follow the same pattern.
    ''' </summary>
    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of Field)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.MetaForms_Field.LoadAll()
    End Function

    ''' <summary>
    ''' nameList is forwarded unchanged, without the splitting and built-in filtering that
    ''' LoadByNameList applies.
    ''' </summary>
    Public Shared Function LoadItemsCountByNameList(ByVal provider As Provider, ByVal nameList As String) As GartaNiaDictionary(Of String, Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.MetaForms_Field.LoadItemsCountByFieldNameList(nameList)
    End Function

    Public Shared Function LoadAllNumeric(ByVal provider As Provider) As GartaNiaObjectList(Of Field)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.MetaForms_Field.LoadAllNumeric()
    End Function

    Public Shared Function LoadForArchiving(ByVal provider As Provider, usage As ArchivingFieldUsage) As GartaNiaObjectList(Of Field)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.MetaForms_Field.LoadForArchiving(usage)
    End Function

    Public Shared Function LoadAllForSearch(ByVal provider As Provider, ByVal type As Enums.Designer.BaseFieldType) As GartaNiaObjectList(Of Field)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.MetaForms_Field.LoadAllForSearch(type)
    End Function

    ''' <summary>
    ''' Keys by Name as stored, and duplicate names are left to GartaNiaDictionary.Add, unlike
    ''' LoadByFormIdToDictionary, which skips repeats. A Nothing list gives an empty dictionary.
    ''' </summary>
    Public Shared Function LoadAllToDictionary(ByVal provider As Provider) As GartaNiaDictionary(Of String, Field)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Dim result As New GartaNiaDictionary(Of String, Field)
      Dim fieldList As GartaNiaObjectList(Of Field) = LoadAll(provider)
      If fieldList IsNot Nothing Then
        For Each field As Field In fieldList
          result.Add(field.Name, field)
        Next
      End If
      Return result
    End Function

    ''' <summary>
    ''' Keys by FieldId. A Nothing list from LoadAll yields an empty dictionary.
    ''' </summary>
    Public Shared Function LoadAllToDictionaryWithIntegerKey(ByVal provider As Provider) As GartaNiaDictionary(Of Integer, Field)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Dim result As New GartaNiaDictionary(Of Integer, Field)
      Dim fieldList As GartaNiaObjectList(Of Field) = LoadAll(provider)
      If fieldList IsNot Nothing Then
        For Each field As Field In fieldList
          result.Add(field.FieldId, field)
        Next
      End If
      Return result
    End Function

    ''' <summary>
    ''' Same as LoadAllToDictionaryWithIntegerKey, but fed by LoadAllNumeric.
    ''' </summary>
    Public Shared Function LoadAllNumericToDictionaryWithIntegerKey(ByVal provider As Provider) As GartaNiaDictionary(Of Integer, Field)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Dim result As New GartaNiaDictionary(Of Integer, Field)
      Dim fieldList As GartaNiaObjectList(Of Field) = LoadAllNumeric(provider)
      If fieldList IsNot Nothing Then
        For Each field As Field In fieldList
          result.Add(field.FieldId, field)
        Next
      End If
      Return result
    End Function

    ''' <summary>
    ''' Uses LoadById and keeps the first field for each Name, dropping later fields with the same
    ''' name. formId must be positive, because LoadById throws otherwise.
    ''' </summary>
    Public Shared Function LoadByFormIdToDictionary(ByVal provider As Provider, ByVal formId As Integer) As GartaNiaDictionary(Of String, Field)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Dim result As New GartaNiaDictionary(Of String, Field)
      Dim fieldList As GartaNiaObjectList(Of Field) = LoadById(provider, formId)
      If fieldList IsNot Nothing Then
        For Each field As Field In fieldList
          If Not result.ContainsKey(field.Name) Then
            result.Add(field.Name, field)
          End If
        Next
      End If
      Return result
    End Function
    Public Shared Function InUse(ByVal provider As Provider, ByVal fieldId As Integer) As Boolean
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.MetaForms_Field.InUse(fieldId)
    End Function

    ''' <summary>
    ''' Returns a list of the MetaformId's in which the field is placed. (Zero-length array indicates that the field is a popup field)
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <param name="fieldId"></param>
    Public Shared Function IsUsedOnForms(ByVal provider As Provider, ByVal fieldId As Integer) As Integer()
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.MetaForms_Field.IsUsedOnForms(fieldId)
    End Function

    Public Shared Function LoadTextFromValue(ByVal provider As Provider, ByVal name As String, ByVal valueId As Integer) As String
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.MetaForms_Field.LoadTextFromValue(name, valueId)
    End Function
    Public Shared Function LoadByIdList(ByVal provider As Provider, ByVal fieldIdList As String) As GartaNiaObjectList(Of Field)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.MetaForms_Field.LoadByIdList(fieldIdList)
    End Function

    ''' <summary>
    ''' Combines four sources: cached fields, a provider load for names not in the cache,
    ''' distribution fields from a contact's CustomData, and dedicated explorer view fields. A
    ''' contact with the LetterMergeDistribution option first switches the cache off, so control
    ''' reaches the non-cached branch, where that contact's distribution fields take the place of
    ''' the provider load.
    ''' </summary>
    Public Shared Function LoadByNameList(ByVal provider As Provider, ByVal fieldNameList As String, Optional ByVal contact As Contact = Nothing) As GartaNiaObjectList(Of Field)
      If contact IsNot Nothing AndAlso (contact.Options And Contact.OptionsEnum.LetterMergeDistribution) = Contact.OptionsEnum.LetterMergeDistribution Then
        StopUsingCache()
      End If

      Dim result As New GartaNiaObjectList(Of Field)
      Dim builtInField As BuiltInField
      Dim loadFieldList As New List(Of String)
      ' Splits on ";" and drops empty entries, then skips anything Enum.TryParse accepts as a
      ' BuiltInField, ignoring case, which includes numeric strings. The remaining names are
      ' lowered and de-duplicated, so "Amount;document_name;AMOUNT;" gives [amount].
      For Each fieldName As String In fieldNameList.Split(CONST_ValueRelatedValueDelimiter.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
        'fields should not be built in fields
        If Not [Enum].TryParse(fieldName, True, builtInField) Then
          If Not loadFieldList.Contains(fieldName.ToLower) Then
            loadFieldList.Add(fieldName.ToLower)
          End If
        End If
      Next

      Dim loadNotCachedFieldList As New List(Of String)
      ' With the cache on, hits are taken from FieldsCache and only misses are collected for the
      ' provider.
      If UseCache Then
        For Each itemFieldName As String In loadFieldList
          If FieldsCache.ContainsKey(itemFieldName) Then
            result.Add(FieldsCache(itemFieldName))
          Else
            loadNotCachedFieldList.Add(itemFieldName)
          End If
        Next
      End If

      ' The provider is checked after the cache scan but before any provider call.
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      If UseCache Then
        ' Misses are joined with ";" again and sent as a single provider request.
        If Not loadNotCachedFieldList Is Nothing AndAlso loadNotCachedFieldList.Count > 0 Then
          Dim resultNotCache As GartaNiaObjectList(Of Field) = provider.MetaForms_Field.LoadByNameList(String.Join(CONST_ValueRelatedValueDelimiter, loadNotCachedFieldList.ToArray))
          If Not resultNotCache Is Nothing AndAlso resultNotCache.Count > 0 Then
            result.AddRange(resultNotCache)
          End If
        End If
      Else
        ' An empty name list skips the provider call and leaves the result empty.
        If loadFieldList.Count > 0 Then
          If contact IsNot Nothing AndAlso (contact.Options And Contact.OptionsEnum.LetterMergeDistribution) = Contact.OptionsEnum.LetterMergeDistribution Then
            ' Distribution fields replace the name-based load entirely. The requested names are
            ' not sent to the provider, and the result holds one text field per child of the
            ' contact's _LetterMergeDistribution node.
            result = LoadNgDPDistributionFields(provider, contact.CustomData)
          Else
            result = provider.MetaForms_Field.LoadByNameList(String.Join(CONST_ValueRelatedValueDelimiter, loadFieldList.ToArray))
          End If
        End If

      End If

      ' New results are stored under their Name, and entries already present are kept, so the
      ' first loaded copy stays in the cache.
      If UseCache Then
        For Each field As Field In result
          If Not FieldsCache.ContainsKey(field.Name) Then
            FieldsCache.Add(field.Name, field)
          End If
        Next
      End If

      Dim explorerViewDedicatedFieldList As New GartaNiaObjectList(Of Field)

      ' Dedicated fields are matched against the lowered requested names, so "sendername" or
      ' "SenderName" in the input appends the SenderName field after the loaded ones.
      For Each field As Field In LoadExplorerViewDedicatedFields(provider)
        If loadFieldList.Contains(field.Name.ToLower) Then
          explorerViewDedicatedFieldList.Add(field)
        End If
      Next

      If explorerViewDedicatedFieldList.Any Then
        result.AddRange(explorerViewDedicatedFieldList)
      End If

      Return result
    End Function

    ''' <summary>
    ''' Get the distribution field, for contacts with letter merge feature
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <param name="customData">the xml that represent the contact fields</param>
    ''' <returns>List of Fields</returns>
    Private Shared Function LoadNgDPDistributionFields(provider As Provider, customData As String) As GartaNiaObjectList(Of Field)
      Dim distributionField As Field
      Dim xmlDoc As New Xml.XmlDocument
      Dim result As New GartaNiaObjectList(Of Field)

      ' With XmlResolver set to Nothing, LoadXml does not fetch external DTDs or entities
      ' referenced in customData.
      xmlDoc.XmlResolver = Nothing
      ' customData must be well-formed XML; otherwise LoadXml throws XmlException, which reaches
      ' the caller of LoadByNameList.
      xmlDoc.LoadXml(customData)

      ' The document element is expected to have a direct child element named
      ' _LetterMergeDistribution, whose children become the fields.
      Dim distributionXmlNode As System.Xml.XmlElement = TryCast(xmlDoc.DocumentElement.SelectSingleNode("_LetterMergeDistribution"), System.Xml.XmlElement)

      ' Each child node becomes a Text field whose Name and Label are the node name and whose Tag
      ' holds its inner text. For example, <Street>Main 1</Street> gives Name "Street" and Tag
      ' "Main 1".
      For Each fildXmlNode As Xml.XmlNode In distributionXmlNode.ChildNodes
        distributionField = New Field(provider)
        distributionField.Type = BaseFieldType.Text
        distributionField.Label = fildXmlNode.Name
        distributionField.Name = fildXmlNode.Name
        distributionField.Tag = fildXmlNode.InnerText
        distributionField.LetterMergeDistribution = True
        result.Add(distributionField)
      Next

      Return result
    End Function

    ''' <summary>
    ''' Sends fieldName straight to the provider, without the splitting, built-in filtering or cache
    ''' of LoadByNameList, and returns the first match or Nothing.
    ''' </summary>
    Public Shared Function LoadByName(ByVal provider As Provider, ByVal fieldName As String) As Field
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Dim result As Field
      Dim fieldList As GartaNiaObjectList(Of Field) = provider.MetaForms_Field.LoadByNameList(fieldName)
      If fieldList Is Nothing OrElse fieldList.Count = 0 Then
        result = Nothing
      Else
        result = fieldList(0)
      End If
      Return result
    End Function

    Public Shared Function CheckName(ByVal provider As Provider, ByVal id As Integer, ByVal name As String, ByVal type As BaseFieldType) As Boolean
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.MetaForms_Field.CheckName(id, name, type)
    End Function

    Public Shared Sub Delete(ByVal provider As Provider, ByVal fieldId As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.MetaForms_Field.Delete(fieldId)
    End Sub

    ''' <summary>
    ''' Reserved names, in lower case, that IsNameProhibited checks against.
    ''' </summary>
    Private Shared ReadOnly ProhibitedNames() As String = New String() {"location", "sum"}

    ''' <summary>
    ''' Rejects Nothing, empty and whitespace-only names, the reserved names, and any BuiltInField
    ''' member name, all without regard to case. "Sum", " " and "DOCUMENT_NAME" all return True.
    ''' </summary>
    Public Shared Function IsNameProhibited(ByVal name As String) As Boolean
      If String.IsNullOrEmpty(name) OrElse String.IsNullOrEmpty(name.Trim) Then Return True

      For Each prohibitedName As String In ProhibitedNames
        If prohibitedName = name.ToLower Then
          Return True
        End If
      Next
      For Each builtinName As String In [Enum].GetNames(GetType(BuiltInField))
        If builtinName.ToLower = name.ToLower Then
          Return True
        End If
      Next
      Return False
    End Function

    Public Shared Function IsLastCompanyPicker(ByVal provider As Provider, ByVal fieldId As Integer) As Boolean
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.MetaForms_Field.IsLastCompanyPicker(fieldId)
    End Function

    ''' <summary>
    ''' Each of these three methods checks the provider and calls the matching provider method.
    ''' </summary>
    Public Shared Sub CreateStateArchiveFields(ByVal provider As Provider)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.MetaForms_Field.CreateStateArchiveFields()
    End Sub
    Public Shared Sub CreateMailRoomFields(ByVal provider As Provider)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.MetaForms_Field.CreateMailroomFields()
    End Sub
    Public Shared Sub CreateInvoiceFields(ByVal provider As Provider)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.MetaForms_Field.CreateInvoiceFields()
    End Sub

    Public Shared Function LoadFieldsForDocumentDistribution(ByVal provider As Provider) As GartaNiaObjectList(Of Field)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.MetaForms_Field.LoadFieldsForDocumentDistribution()
    End Function

    ''' <summary>
    ''' Returns without doing anything when the provider or userPickerName is missing or empty,
    ''' where most of the other wrappers throw.
    ''' </summary>
    Public Shared Sub UP_ApplyIncludeUsersToAllMetaforms(ByVal provider As Provider, ByVal userPickerName As String, ByVal includeUsersValue As Enums.IncludeUsersType)
      If provider Is Nothing OrElse userPickerName Is Nothing OrElse userPickerName.Length = 0 Then Return
      provider.MetaForms_Field.UP_ApplyIncludeUsersToAllMetaforms(userPickerName, includeUsersValue)
    End Sub
#End Region

#Region "Caching"
    ''' <summary>
    ''' Shared by every caller in the process and keyed by field Name. It exists only between
    ''' StartUsingCache and StopUsingCache.
    ''' </summary>
    Private Shared FieldsCache As GartaNiaDictionary(Of String, Field)

    Private Shared Property UseCache As Boolean = False

    ''' <summary>
    ''' Turns the cache on with a new empty dictionary, discarding whatever an earlier start had
    ''' collected.
    ''' </summary>
    Public Shared Sub StartUsingCache()
      UseCache = True
      FieldsCache = New GartaNiaDictionary(Of String, Field)
    End Sub

    ''' <summary>
    ''' Clears and releases the dictionary. LoadByNameList also calls this for letter-merge
    ''' contacts, which turns the cache off for all later callers until StartUsingCache runs again.
    ''' </summary>
    Public Shared Sub StopUsingCache()
      UseCache = False
      If FieldsCache IsNot Nothing Then
        FieldsCache.Clear()
        FieldsCache = Nothing
      End If
    End Sub
#End Region


    ''' <summary>
    ''' Nothing counts as not a picker.
    ''' </summary>
    Public Shared Function IsKindOfPicker(ByVal field As Field) As Boolean
      If field Is Nothing Then
        Return False
      End If
      Return IsKindOfPicker(field.Type)
    End Function

    ''' <summary>
    ''' UserPicker, Partpicker and GroupManager count as pickers; ContactPicker and ItemSelector do
    ''' not.
    ''' </summary>
    Public Shared Function IsKindOfPicker(ByVal fieldType As BaseFieldType) As Boolean
      Select Case fieldType
        Case BaseFieldType.UserPicker, BaseFieldType.Partpicker, BaseFieldType.GroupManager
          Return True
        Case Else
          Return False
      End Select
    End Function
#Region "Non shared functions"

    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Passes the whole object to the provider and returns its Integer result. Unlike Delete,
    ''' Provider is not checked here.
    ''' </summary>
    Public Function Save() As Integer
      Return Me.Provider.MetaForms_Field.Save(Me)
    End Function
    ''' <summary>
    ''' Deletes by FieldId, so a field that was never saved sends 0 to the provider.
    ''' </summary>
    Public Sub Delete()
      If Me.Provider Is Nothing Then Throw New ArgumentNullException("provider")
      Me.Provider.MetaForms_Field.Delete(Me.FieldId)
    End Sub

    ''' <summary>
    ''' Performs the same lookup as the default FieldPropetyValue property but returns Nothing
    ''' instead of String.Empty when the property is absent. GetPropertyNumber tests with
    ''' IsNullOrEmpty, which covers both.
    ''' </summary>
    Public Function GetFieldPropertyValue(ByVal PropertyType As PropertyType) As String
      For Each item As PropertySelection In Me.Properties
        If item.PropertyId = PropertyType Then
          Return item.Value
        End If
      Next
      Return Nothing
    End Function

    ''' <summary>
    ''' Parses with the invariant culture. When the value is missing or not an integer,
    ''' MaxValueAsNumberOfChars, CodeType and MaxValueAsDigits fall back to 10 and every other type
    ''' gets 0, the Integer default. So "25" gives 25, "abc" for CodeType gives 10, and "abc" for
    ''' Mandatory gives 0.
    ''' </summary>
    Public Function GetPropertyNumber(ByVal type As PropertyType) As Integer
      Dim value As String = GetFieldPropertyValue(type)
      If Not String.IsNullOrEmpty(value) AndAlso Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, Nothing) Then
        ' The string is converted to Integer implicitly on return, after TryParse has confirmed
        ' that it parses.
        Return value
      Else

        Select Case type
          Case PropertyType.MaxValueAsNumberOfChars, PropertyType.CodeType, PropertyType.MaxValueAsDigits
            Return 10
        End Select

      End If
    End Function

    ''' <summary>
    ''' Writes scalar values as attributes on the element created by the base class. Type and
    ''' FieldTextType are stored as their Integer values, which FromXml reads back with GetInteger.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      Me.SetAttribute(element, "id", Me.FieldId)
      Me.SetAttribute(element, "tabId", Me.TabId)
      Me.SetAttribute(element, "type", CInt(Me.Type))
      Me.SetAttribute(element, "toolTip", Me.ToolTip)
      Me.SetAttribute(element, "label", Me.Label)
      Me.SetAttribute(element, "name", Me.Name)
      Me.SetAttribute(element, "created", Me.Created)
      If Not Me.CreatedBy Is Nothing Then
        Me.CreatedBy.ToXml(element, "createdBy")
      End If
      Me.SetAttribute(element, "createdById", Me.CreatedBy_Id)
      Me.SetAttribute(element, "createdByName", Me.CreatedBy_Name)
      Me.SetAttribute(element, "lastEdited", Me.LastEdited)
      If Not Me.LastEditedBy Is Nothing Then
        Me.LastEditedBy.ToXml(element, "lastEditedBy")
      End If
      Me.SetAttribute(element, "lastEditedById", Me.LastEditedBy_Id)
      Me.SetAttribute(element, "lastEditedByName", Me.LastEditedBy_Name)
      ' Reads the backing fields rather than the properties, so serialising does not create empty
      ' lists, and empty lists are left out of the XML.
      If Not Me._Values Is Nothing AndAlso Me._Values.Count > 0 Then
        Me._Values.ToXml(element, "values")
      End If
      If Not Me._Properties Is Nothing AndAlso Me._Properties.Count > 0 Then
        Me._Properties.ToXml(element, "properties")
      End If
      ' These attributes are optional when read. FromXml assigns them only when present, so XML
      ' without them keeps the default values.
      Me.SetAttribute(element, "fieldTextType", CInt(Me.FieldTextType))
      Me.SetAttribute(element, "useInDocumentArchiving", Me.UseInDocumentArchiving)
      Me.SetAttribute(element, "useInProjectsArchiving", Me.UseInProjectsArchiving)
      Me.SetAttribute(element, "useInContactsArchiving", Me.UseInContactsArchiving)
      Me.SetAttribute(element, "description", Me.Description)
      Me.SetAttribute(element, "useInSearch", Me.UseInSearch)

      Return element
    End Function

    ''' <summary>
    ''' Version 1.0 of the user-friendly format is identical to ToXml, and
    ''' FromUserFriendlyXmlVersion1_0 mirrors this by calling FromXml.
    ''' </summary>
    Protected Overrides Function ToUserFriendlyXmlVersion1_0(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Return Me.ToXml(parentElement)
    End Function

    ''' <summary>
    ''' Requires the element itself to be named after the class; any other tag name throws
    ''' ArgumentException before anything is read.
    ''' </summary>
    Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Field
      If currentElement.Name <> GetType(Field).Name Then _
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Field).Name, currentElement.Name))

      'if the xml element is a valid field object, create a new field object from the provider
      'and fill all the needed attributes

      Dim result As New Field(provider)
      With result
        .FieldId = GetInteger(currentElement, "id")
        .TabId = GetInteger(currentElement, "tabId")
        .Name = GetString(currentElement, "name")
        .ToolTip = GetString(currentElement, "toolTip")
        .Label = GetString(currentElement, "label")
        ' Type is assigned before Properties, so the Properties setter filters against the loaded
        ' type rather than the default.
        .Type = GetInteger(currentElement, "type")
        .Created = GetDate(currentElement, "created")
        .CreatedBy = Users.UserInformation.FromXml(provider, currentElement, "createdBy")
        .CreatedBy_Id = GetInteger(currentElement, "createdById")
        .CreatedBy_Name = GetString(currentElement, "createdByName")
        .LastEdited = GetDate(currentElement, "lastEdited")
        .LastEditedBy = Users.UserInformation.FromXml(provider, currentElement, "lastEditedBy")
        .LastEditedBy_Id = GetInteger(currentElement, "lastEditedById")
        .LastEditedBy_Name = GetString(currentElement, "lastEditedByName")
        .Values = GartaNiaObjectList(Of Value).FromXml(provider.MetaForms_Value, currentElement, "values")
        ' Any exception while reading properties is caught and ignored, leaving Properties unset
        ' so that the next read creates an empty list.
        Try
          .Properties = GartaNiaObjectList(Of PropertySelection).FromXml(provider.MetaForms_PropertySelection, currentElement, "properties")
        Catch ex As Exception
        End Try

        If currentElement.HasAttribute("fieldTextType") Then .FieldTextType = GetInteger(currentElement, "fieldTextType")
        If currentElement.HasAttribute("useInDocumentArchiving") Then .UseInDocumentArchiving = GetBoolean(currentElement, "useInDocumentArchiving")
        If currentElement.HasAttribute("useInProjectsArchiving") Then .UseInProjectsArchiving = GetBoolean(currentElement, "useInProjectsArchiving")
        If currentElement.HasAttribute("useInContactsArchiving") Then .UseInContactsArchiving = GetBoolean(currentElement, "useInContactsArchiving")
        If currentElement.HasAttribute("description") Then .Description = GetString(currentElement, "description")
        If currentElement.HasAttribute("useInSearch") Then .UseInSearch = GetBoolean(currentElement, "useInSearch")

      End With

      Return result
    End Function

    ''' <summary>
    ''' Loading main form and all related fields from an XML in the DesignerModelForm struct
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <param name="parentElement"></param>
    Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As Field
      ' Looks at the direct children of parentElement for the first node named name, and only that
      ' match is used. Returns Nothing when there is no such node or it has no first child.
      If parentElement.HasChildNodes Then
        For Each xmlNode As System.Xml.XmlNode In parentElement.ChildNodes

          If xmlNode.Name = name Then
            Dim xmlElement As System.Xml.XmlElement = TryCast(xmlNode, System.Xml.XmlElement)
            If Not xmlElement Is Nothing Then
              ' The field data sits in the wrapper's first child, which is cast to XmlElement. The
              ' optional flags below are read from that child as well.
              Dim currentElement As System.Xml.XmlElement = CType(xmlElement.FirstChild, System.Xml.XmlElement)
              If Not currentElement Is Nothing Then
                Dim result As New Field(provider)
                With result
                  .FieldId = GetInteger(currentElement, "id")
                  .TabId = GetInteger(currentElement, "tabId")
                  .Name = GetString(currentElement, "name")
                  .ToolTip = GetString(currentElement, "toolTip")
                  .Label = GetString(currentElement, "label")
                  .Type = GetInteger(currentElement, "type")
                  .Created = GetDate(currentElement, "created")
                  .CreatedBy = Users.UserInformation.FromXml(provider, currentElement, "createdBy")
                  .CreatedBy_Id = GetInteger(currentElement, "createdById")
                  .CreatedBy_Name = GetString(currentElement, "createdByName")
                  .LastEdited = GetDate(currentElement, "lastEdited")
                  .LastEditedBy = Users.UserInformation.FromXml(provider, currentElement, "lastEditedBy")
                  .LastEditedBy_Id = GetInteger(currentElement, "lastEditedById")
                  .LastEditedBy_Name = GetString(currentElement, "lastEditedByName")

                  If currentElement.HasAttribute("fieldTextType") Then .FieldTextType = GetInteger(currentElement, "fieldTextType")
                  If currentElement.HasAttribute("useInDocumentArchiving") Then .UseInDocumentArchiving = GetBoolean(currentElement, "useInDocumentArchiving")
                  If currentElement.HasAttribute("useInProjectsArchiving") Then .UseInProjectsArchiving = GetBoolean(currentElement, "useInProjectsArchiving")
                  If currentElement.HasAttribute("useInContactsArchiving") Then .UseInContactsArchiving = GetBoolean(currentElement, "useInContactsArchiving")
                  If currentElement.HasAttribute("description") Then .Description = GetString(currentElement, "description")
                  ' Values and Properties are read after Type, so the Properties filter sees the
                  ' loaded type. Errors while reading properties are ignored here too.
                  .Values = GartaNiaObjectList(Of Value).FromXml(provider.MetaForms_Value, currentElement, "values")
                  Try
                    .Properties = GartaNiaObjectList(Of PropertySelection).FromXml(provider.MetaForms_PropertySelection, currentElement, "properties")
                  Catch ex As Exception
                  End Try
                  If currentElement.HasAttribute("fieldTextType") Then .FieldTextType = GetInteger(currentElement, "fieldTextType")
                  If currentElement.HasAttribute("useInSearch") Then .UseInSearch = GetBoolean(currentElement, "useInSearch")
                End With
                Return result
              End If
            End If
          End If
        Next
      End If

      Return Nothing
    End Function

    ''' <summary>
    ''' Only the version string "1.0" is understood. Any other version throws
    ''' NotImplementedException naming the type and the version.
    ''' </summary>
    Public Overloads Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As Field
      Select Case version
        Case "1.0" : Return Field.FromUserFriendlyXmlVersion1_0(provider, currentElement)
        Case Else : Throw New NotImplementedException("Parsing is not implemented for type """ & GetType(Field).Name & """ in  version " & version)
      End Select
    End Function
    Protected Overloads Shared Function FromUserFriendlyXmlVersion1_0(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Field
      Return Field.FromXml(provider, currentElement)
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
      Dim fieldObj As Field = TryCast(obj, Field)
      If fieldObj IsNot Nothing Then
        ' And and AndAlso bind before OrElse, so the test reads: same non-zero FieldId, or both
        ' FieldIds zero with equal Name. Two saved fields with id 7 are equal, and so are two
        ' unsaved SenderName fields. Ids 7 and 0 do not match here and fall through.
        If fieldObj.FieldId = Me.FieldId AndAlso Not Me.FieldId = 0 OrElse (fieldObj.Name = Me.Name AndAlso Me.FieldId = 0) And fieldObj.FieldId = 0 Then
          Return True
        End If
      End If

      ' When the id and name rules do not match, or obj is not a Field, the result comes from the
      ' base class Equals.
      Return MyBase.Equals(obj)
    End Function

    ''' <summary>
    ''' Returns the first entry in Values whose cpe equals id, or Nothing if there is none. Reading
    ''' Values creates an empty list when none is stored.
    ''' </summary>
    Public Function GetValueById(ByVal id As Integer) As Value
      For Each value As Value In Values
        If value.cpe = id Then
          Return value
        End If
      Next
      Return Nothing
    End Function

#End Region
    ''' <summary>
    ''' Formats the same text as the class's DebuggerDisplay attribute, for example "FieldId-7;
    ''' Name-amt; Type-Text".
    ''' </summary>
    Public ReadOnly Property DebuggerDisplay As String
      Get
        Return String.Format("FieldId-{0}; Name-{1}; Type-{2}", Me.FieldId.ToString, Me.Name, Me.Type.ToString)
      End Get
    End Property

  End Class
End Namespace
