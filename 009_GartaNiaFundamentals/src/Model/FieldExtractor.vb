' Turns one business record (a document, file, contact, task, workflow form or user) into named
' string values for two kinds of fields: custom fields kept as XML in the record's CustomData, and
' built-in fields numbered in GartaniaBuiltInField. A constructor binds the extractor to one
' record and, for some tables, loads its designer layout. GetGartaniaFields then walks the shared
' custom field list and a band of built-in fields into a dictionary, and picker fields can spawn
' nested extractors for the picked user or contact. ShowDisplayValue chooses between readable text
' and raw ids or OA date numbers, and several steps switch it off briefly to fetch ids. The field
' list is Shared across all instances, while parts, the parsed custom data and the Office helper
' are cached per instance on first use.
Imports System.Text
Imports System.Xml
Imports GartaNia.ApplicationContext
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.ConversationV2
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.HierachyItems.Taxonomy
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.WFForm
Imports GartaNia.Fundamentals.Objects.Designer.Xaml
Imports GartaNia.Fundamentals.Properties
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty
Imports GartaNia.Fundamentals.Model.Merge


Namespace Model
    ''' <summary>
    ''' Each instance serves one record. The typed property that matches TableId (Document, File,
    ''' Contact, Task, WFForm or User) must be set before that table's built-in fields are read,
    ''' because the per-table readers dereference it directly. Caches such as the parsed custom data
    ''' and Parts are filled once and never refreshed, so a new extractor is needed once the record
    ''' changes.
    ''' </summary>
    Public Class FieldExtractor


        ''' <summary>
        ''' When set, user, contact and country pickers read their text from
        ''' FieldExtractorCache.GetPartToString instead of Parts. Document status, store, type and
        ''' folder are also looked up in it instead of being loaded through Provider.
        ''' </summary>
        Public Property FieldExtractorCache As FieldExtractorCache
        Public Property Provider As Provider
        ''' <summary>
        ''' Together with TableId this identifies the record. The pair is also the key handed to
        ''' FieldExtractorCache.GetPartToString and is copied into the values built by
        ''' GetFormulaFieldsValues.
        ''' </summary>
        Public Property RecordId As Integer
        ''' <summary>
        ''' Drives every per-table Select Case: which typed record Parts reads from, what GetNumber
        ''' returns, which built-in band GetGartaniaFields walks and which conversation list
        ''' GetConversationValue uses.
        ''' </summary>
        Public Property TableId As TableId
        ''' <summary>
        ''' GetGartaniaFields passes this as text to the user picker expansion under the name
        ''' "workflowStarter", so the default 0 is handed on as the id "0".
        ''' </summary>
        Public Property WorkflowStarterId As Integer = 0
        ''' <summary>
        ''' Used only when UserTimeZone is Nothing, through GartaNiaDate.AddLocalOffsetHours.
        ''' </summary>
        Public Property LocalOffsetHoursSummer As Integer = 0
        ''' <summary>
        ''' Pairs with LocalOffsetHoursSummer and, like it, is read only when UserTimeZone is
        ''' Nothing.
        ''' </summary>
        Public Property LocalOffsetHoursWinter As Integer = 0
        ''' <summary>
        ''' When set, AddLocalOffsetHours treats each stored date as UTC and converts it into this
        ''' zone, and the two offset-hour properties are ignored.
        ''' </summary>
        Public Property UserTimeZone As TimeZoneInfo
        ''' <summary>
        ''' In display mode, checkboxes return the label key itself, and dropdown, radio and
        ''' multi-selection options return their item text as stored, instead of the text resolved
        ''' through Label.GetLabel.
        ''' </summary>
        Public Property ShowLabelPlaceholder As Boolean
        ''' <summary>
        ''' The main mode switch. True yields readable text such as names, labels and formatted
        ''' dates; False yields raw stored values such as record ids, option ids and OA date
        ''' numbers. GetCustomFieldSystemValue, GetSystemFieldSystemValue and GetFormulaFieldsValues
        ''' flip it for a single read and then set it back.
        ''' </summary>
        Public Property ShowDisplayValue As Boolean
        ''' <summary>
        ''' When True, dates whose OA value is 3 or less are treated as unset, which includes
        ''' Date.MinValue at OA 0. Such dates give "" in display mode and Nothing in raw mode. The
        ''' Shared helpers turn it on.
        ''' </summary>
        Public Property SkipMinDates As Boolean = False
        ''' <summary>
        ''' Precomputed values that take priority over the XML. GetCustomFieldValue(XmlNode) returns
        ''' the Value of the first entry whose FieldName matches the field name ignoring case,
        ''' before the field type is even considered.
        ''' </summary>
        Public Property ObjectCustomFields As GartaNiaObjectList(Of ObjectCustomFieldValue)
        ''' <summary>
        ''' When True, every user picker found by GetGartaniaFields also adds one
        ''' "&lt;field&gt;.&lt;built-in name&gt;" entry per supported user built-in field. Each
        ''' value is read through a nested extractor for the picked user.
        ''' </summary>
        Public Property LoadUserPickerSystemFields As Boolean = False
        ''' <summary>
        ''' The contact counterpart of LoadUserPickerSystemFields; it expands contact pickers over
        ''' the contact band of built-in fields.
        ''' </summary>
        Public Property LoadContactPickerSystemFields As Boolean
        ''' <summary>
        ''' When True, GetGartaniaFields keeps only built-in fields marked with
        ''' WorkflowEditableAttribute. In that case its usual supported-field checks and its "time"
        ''' name filter are skipped.
        ''' </summary>
        Public Property EditableSystemFieldsOnly As Boolean = False
        ''' <summary>
        ''' In raw mode, drops the time before the OA conversion, so 45296.75 becomes "45296".
        ''' </summary>
        Public Property DatePartOnly As Boolean = False


        ''' <summary>
        ''' Public, unlike the other typed records. OfficeInteraction, GetSpecialSystemFieldValue
        ''' and the explorer view fields all read it, and they try the document before the file.
        ''' </summary>
        Public Property Document As Document

        Protected Property File As File

        Protected Property Contact As GartaNia.Fundamentals.Model.AddressBook.Contact

        Protected Property Task As TaskNotification

        Protected Property WFForm As GartaNia.Fundamentals.Model.WFForm.FormData

        Protected Property User As User

        ''' <summary>
        ''' The record seen as a custom-data holder; its CustomData string is the XML that custom
        ''' field reads parse. GetGartaniaFields casts it back into the typed property for the
        ''' current table.
        ''' </summary>
        Protected Property ICustomDataObject As ICustomData
        ''' <summary>
        ''' Set to True at the start of LoadCustomData even when parsing fails. As a result the XML
        ''' is parsed at most once per instance, and later calls that pass a different customData
        ''' string still read the first result.
        ''' </summary>
        Private Property IsCustomDataLoaded As Boolean = False
        ''' <summary>
        ''' The first "customdata" element of the parsed XML. It is Nothing when the string was
        ''' empty, could not be parsed or had no such element.
        ''' </summary>
        Private Property CustomDataNode As XmlNode
        ''' <summary>
        ''' Older designer layout. When it is set, GetBuiltInDate takes its date patterns from it
        ''' and ignores NewGartaNiaObjectDesign.
        ''' </summary>
        Private Property GartaNiaObjectDesign As TabControl
        ''' <summary>
        ''' Newer designer layout. GetBuiltInDate uses it for date patterns whenever
        ''' GartaNiaObjectDesign is Nothing.
        ''' </summary>
        Private Property NewGartaNiaObjectDesign As Model.Designer.TabControl
        Private Property GartaNiaObjectDesignCollection As Dictionary(Of String, XamlControl)
        Private Property NewGartaNiaObjectDesignCollection As Dictionary(Of String, Model.Designer.XamlControl)

        ''' <summary>
        ''' Culture handed by name to nested picker extractors and to OfficeInteraction. It stays
        ''' Nothing for constructors that do not set it, and an empty name is passed in that case.
        ''' </summary>
        Protected Property Cultrure As Globalization.CultureInfo

        ''' <summary>
        ''' The user id behind the most recent display-name style field read. Several cases reset it
        ''' to 0 first, so a missing user leaves 0 rather than the id from an earlier read.
        ''' </summary>
        Protected LastExtractedDisplayNameUserId As Integer


        Private _DocumentStatusList As GartaNiaObjectList(Of DocumentStatus)
        Private _FileStatusList As GartaNiaObjectList(Of FileStatus)
        Private ReadOnly Property DocumentStatusList As GartaNiaObjectList(Of DocumentStatus)
            Get
                If _DocumentStatusList Is Nothing Then
                    _DocumentStatusList = DocumentStatus.LoadAll(Provider)
                End If
                Return _DocumentStatusList
            End Get
        End Property
        Private ReadOnly Property FileStatusList As GartaNiaObjectList(Of FileStatus)
            Get
                If _FileStatusList Is Nothing Then
                    _FileStatusList = FileStatus.LoadAll(Provider)
                End If
                Return _FileStatusList
            End Get
        End Property
        ''' <summary>
        ''' Shared, so one list serves every instance in the process. Constructors with resetFields
        ''' True clear it, and a non-null fields argument replaces it. The next read reloads it
        ''' through the Provider of whichever instance asks first.
        ''' </summary>
        Protected Shared _Fields As GartaNiaObjectList(Of Field)
        Protected Overridable ReadOnly Property Fields As GartaNiaObjectList(Of Field)
            Get
                If _Fields Is Nothing Then
                    _Fields = Field.LoadAll(Provider)
                End If
                Return _Fields
            End Get
        End Property

        Private _Parts As GartaNiaObjectList(Of Part.Part)
        ''' <summary>
        ''' Loaded once from the typed record for the current table. Note, TrashItem, History and
        ''' any table without a case get an empty list. For User the load is skipped, so the list
        ''' stays Nothing unless a constructor supplied parts. Constructors that pass parts set
        ''' _Parts directly, which bypasses this load.
        ''' </summary>
        Private ReadOnly Property Parts As GartaNiaObjectList(Of Part.Part)
            Get
                If _Parts Is Nothing And Not TableId = Enums.TableId.User Then
                    Select Case TableId
                        Case TableId.Document
                            _Parts = Document.PartList
                        Case TableId.File
                            _Parts = File.PartList
                        Case TableId.WFForm
                            _Parts = WFForm.PartList
                        Case TableId.User
                            Return Nothing
                        Case TableId.Task
                            _Parts = Task.PartList
                        Case TableId.Person, TableId.Company, TableId.Contact
                            _Parts = Contact.PartList
                        Case TableId.Note
                        Case TableId.TrashItem
                        Case TableId.History
                    End Select
                    ' Returning an empty list instead of Nothing lets GetPickerValueAsString and
                    ' the explorer view loop over parts without a null check.
                    If _Parts Is Nothing Then
                        _Parts = New GartaNiaObjectList(Of Part.Part)
                    End If
                End If
                Return _Parts
            End Get
        End Property


        Private _OfficeInteraction As Merge.OfficeInteraction = Nothing
        ''' <summary>
        ''' Built on first use from the first record found among Document, File and Contact. When
        ''' none of them is set it stays Nothing, and the build is tried again on each later read.
        ''' Only formula fields use it.
        ''' </summary>
        Private ReadOnly Property OfficeInteraction As Merge.OfficeInteraction
            Get
                If _OfficeInteraction Is Nothing Then
                    Dim cultureName As String = String.Empty
                    If Cultrure IsNot Nothing Then
                        cultureName = Cultrure.Name
                    End If

                    If Document IsNot Nothing Then
                        _OfficeInteraction = New Merge.OfficeInteraction(Provider, Document, Enums.TableId.Unknown, 0, 0, 0, cultureName, False, False)
                    Else
                        If File IsNot Nothing Then
                            _OfficeInteraction = New Merge.OfficeInteraction(Provider, File, 0, 0, cultureName, False, False)
                        Else
                            If Contact IsNot Nothing Then
                                _OfficeInteraction = New Merge.OfficeInteraction(Provider, Nothing, Contact.TableId, Contact.ContactId, 0, 0, cultureName, False, False)
                            End If
                        End If
                    End If

                End If
                Return _OfficeInteraction
            End Get

        End Property

        ''' <summary>
        ''' Creates an empty extractor for derived classes; the document-and-file constructor chains
        ''' to it first.
        ''' </summary>
        Protected Sub New()
        End Sub


        ''' <summary>
        ''' Binds a contact or person. Only persons in display mode get a design, so only they can
        ''' use designer date patterns; the caller may pass the design to save a load. DesignId is
        ''' not set here, so GetFormulaFieldsValues returns Nothing for extractors made this way.
        ''' </summary>
        Public Sub New(provider As Provider, contact As Model.AddressBook.Contact, cultureName As String, Optional displayValue As Boolean = False, Optional resetFields As Boolean = True, Optional design As Form = Nothing)
            Me.RecordId = contact.ContactId
            Me.TableId = contact.TableId
            Me.Provider = provider
            ShowDisplayValue = displayValue
            ' Clearing the Shared list here affects every other live extractor, which then reloads
            ' the list on its next read.
            If resetFields Then
                _Fields = Nothing
            End If
            Me.Contact = contact
            If Me.TableId = Enums.TableId.Person AndAlso ShowDisplayValue Then
                ' With no design supplied, the design id comes from the person's contact type.
                If (design Is Nothing) Then
                    design = Form.LoadById(provider, contact.ContactType.PersonDesignId)
                End If
                If design IsNot Nothing Then
                    ' IsNewDesign decides which of the two layout models parses the XAML; only one
                    ' of the two design properties is set.
                    If design.IsNewDesign Then
                        NewGartaNiaObjectDesign = Model.Designer.TabControl.FromXmlString(provider, design.Xaml)
                    Else
                        GartaNiaObjectDesign = New TabControl(design.Xaml)

                    End If


                End If
            End If

            ' The contact itself holds the custom data XML.
            _ICustomDataObject = contact
        End Sub


        ''' <summary>
        ''' Binds a user record, mainly for user picker expansion in GetFieldExtractorForPicker. No
        ''' custom data object, culture or design is set, so only the user built-in fields from
        ''' GetUserSystemFieldValue carry data here. Parts stays Nothing for the User table.
        ''' </summary>
        Public Sub New(provider As Provider, user As Users.User, cultureName As String, Optional displayValue As Boolean = False, Optional resetFields As Boolean = True)
            Me.RecordId = user.UserId
            Me.TableId = Enums.TableId.User
            Me.Provider = provider
            _ShowDisplayValue = displayValue
            If resetFields Then
                _Fields = Nothing
            End If
            Me.User = user


        End Sub

        ''' <summary>
        ''' Loads the record by id and table, casts the loaded object into the matching typed
        ''' property and sets the thread culture. For files, documents and workflow forms it also
        ''' loads their design and sets DesignId. The design is read without a null check, so the
        ''' type's design must exist.
        ''' </summary>
        Public Sub New(provider As Provider, recordId As Integer, tableId As TableId, cultureName As String, Optional displayValue As Boolean = False, Optional resetFields As Boolean = True, Optional fields As GartaNiaObjectList(Of Model.MetaForms.Field) = Nothing)
            Me.RecordId = recordId
            Me.TableId = tableId
            Me.Provider = provider
            _ShowDisplayValue = displayValue
            If resetFields Then
                _Fields = Nothing
            End If
            ' A fields list that is given replaces the shared list.
            If fields IsNot Nothing Then
                _Fields = fields
            End If

            Cultrure = New Globalization.CultureInfo(cultureName)
            ' This changes the culture of the calling thread, and the change remains after the
            ' constructor returns. Later calls on that thread that use no explicit culture follow
            ' it, such as the Double.Parse in GetNumericValueAsString, ToShortTimeString and
            ' ToShortDateString.
            System.Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(cultureName)
            ' The generic loader returns the record as ICustomData. The cast below must match the
            ' table, or CType throws InvalidCastException.
            Me.ICustomDataObject = GartaNiaObject.LoadICustomDataObjectById(provider, recordId, tableId)
            Dim designObject As Form
            Select Case tableId
                Case TableId.Document
                    Me.Document = CType(Me.ICustomDataObject, Document)

                Case TableId.File
                    Me.File = CType(Me.ICustomDataObject, File)

                Case TableId.Person, TableId.Company, TableId.Contact
                    Me.Contact = CType(Me.ICustomDataObject, GartaNia.Fundamentals.Model.AddressBook.Contact)

                Case TableId.Task
                    Me.Task = CType(Me.ICustomDataObject, TaskNotification)

                Case TableId.WFForm
                    Me.WFForm = CType(Me.ICustomDataObject, GartaNia.Fundamentals.Model.WFForm.FormData)

                Case TableId.Note
                Case TableId.TrashItem
                Case TableId.History
            End Select

            ' Files and documents take the design from their type; a workflow form uses its own
            ' FormId as the design id.
            If tableId = Enums.TableId.File Then
                Me.DesignId = Me.File.FileType.DesignId
                designObject = Form.LoadById(provider, Me.File.FileType.DesignId)
                NewGartaNiaObjectDesign = Model.Designer.TabControl.FromXmlString(provider, designObject.Xaml)
            End If

            If tableId = Enums.TableId.Document Then
                Me.DesignId = Me.Document.DocumentType.DesignId
                designObject = Form.LoadById(provider, Me.Document.DocumentType.DesignId)
                NewGartaNiaObjectDesign = Model.Designer.TabControl.FromXmlString(provider, designObject.Xaml)
            End If

            If tableId = Enums.TableId.WFForm Then
                Me.DesignId = WFForm.FormId
                designObject = Form.LoadById(provider, WFForm.FormId)
                NewGartaNiaObjectDesign = Model.Designer.TabControl.FromXmlString(provider, designObject.Xaml)
            End If

        End Sub

        ''' <summary>
        ''' Builds a record-less extractor over a given parts list, as used by the Shared
        ''' GetCustomFieldValue. Custom values then come only from the XML passed in, and picker
        ''' values only from these parts.
        ''' </summary>
        Public Sub New(provider As Provider, parts As GartaNiaObjectList(Of Part.Part), showDisplayValue As Boolean)
            Me.Provider = provider
            _Parts = parts
            _ShowDisplayValue = showDisplayValue
        End Sub

        ''' <summary>
        ''' Binds a contact together with a FieldExtractorCache. Persons use the contact type's
        ''' person design and companies use its company design; a plain contact, or a missing
        ''' contact type, leaves DesignId at 0. The design is loaded for that id and is used only if
        ''' one comes back.
        ''' </summary>
        Public Sub New(provider As Provider, contact As GartaNia.Fundamentals.Model.AddressBook.Contact, showDisplayValue As Boolean, fieldExtractorCache As FieldExtractorCache)
            Me.Provider = provider
            Me.Contact = contact
            _Parts = contact.PartList
            _ShowDisplayValue = showDisplayValue
            Me.RecordId = contact.ContactId
            Me.TableId = contact.TableId
            Me.FieldExtractorCache = fieldExtractorCache
            _ICustomDataObject = contact
            ' The current culture is captured here rather than set, so unlike the id-based
            ' constructor this one leaves the thread culture as it is.
            Me.Cultrure = Globalization.CultureInfo.CurrentCulture
            If Me.TableId = Enums.TableId.Person Then
                If (contact.ContactType IsNot Nothing) Then
                    Me.DesignId = contact.ContactType.PersonDesignId
                End If
            ElseIf Me.TableId = Enums.TableId.Company Then
                If (contact.ContactType IsNot Nothing) Then
                    Me.DesignId = contact.ContactType.CompanyDesignId
                End If
            End If
            Dim designObject = Form.LoadById(provider, Me.DesignId)
            If designObject IsNot Nothing Then
                NewGartaNiaObjectDesign = Model.Designer.TabControl.FromXmlString(provider, designObject.Xaml)
            End If

        End Sub


        ''' <summary>
        ''' Binds a file without a provider; RecordId and TableId are not set here either. The
        ''' file's own parts serve the pickers.
        ''' </summary>
        Public Sub New(file As File, showDisplayValue As Boolean, Optional fields As GartaNiaObjectList(Of Field) = Nothing)
            Me.File = file
            _ICustomDataObject = file
            _Parts = file.PartList
            _ShowDisplayValue = showDisplayValue
            If fields IsNot Nothing Then
                _Fields = fields
            End If

        End Sub

        ''' <summary>
        ''' The document counterpart of the file constructor above, with the same limits.
        ''' </summary>
        Public Sub New(document As Document, showDisplayValue As Boolean, Optional fields As GartaNiaObjectList(Of Field) = Nothing)
            Me.Document = document
            ICustomDataObject = document
            _Parts = document.PartList
            _ShowDisplayValue = showDisplayValue
            If fields IsNot Nothing Then
                _Fields = fields
            End If
        End Sub

        ''' <summary>
        ''' Binds a document or a file along with a cache. When both are given the document wins and
        ''' supplies the record id, table and design. Both objects are kept, however, so
        ''' OfficeInteraction and the explorer view still try the document first.
        ''' </summary>
        Public Sub New(provider As Provider, document As Document, file As File, parts As GartaNiaObjectList(Of Part.Part), showDisplayValue As Boolean, fieldExtractorCache As FieldExtractorCache)
            Me.New()
            Me.Provider = provider
            Me.Document = document
            Me.File = file
            If document IsNot Nothing Then
                Me.RecordId = document.Id
                Me.TableId = Enums.TableId.Document
                _ICustomDataObject = document
                If (document.DocumentType IsNot Nothing) Then
                    Me.DesignId = document.DocumentType.DesignId
                End If
            ElseIf file IsNot Nothing Then
                Me.RecordId = file.Id
                Me.TableId = Enums.TableId.File
                _ICustomDataObject = file
                If file.FileType IsNot Nothing Then
                    Me.DesignId = file.FileType.DesignId
                End If
            End If
            _Parts = parts
            ShowDisplayValue = showDisplayValue
            Me.FieldExtractorCache = fieldExtractorCache
            Me.Cultrure = Globalization.CultureInfo.CurrentCulture

        End Sub


        ''' <summary>
        ''' Compares names ignoring case and returns the first match, or Nothing. Reading Fields
        ''' here can trigger the load of the shared list.
        ''' </summary>
        Public Function GetFieldByName(name As String) As Field
            For Each Field In Fields
                If Field.Name.ToLower = name.ToLower Then
                    Return Field
                End If
            Next
            Return Nothing
        End Function


        ''' <summary>
        ''' Returns the identifying number for each table: a contact gives its Account, a task its
        ''' NotificationId and a workflow form its FormId. Other tables give "".
        ''' </summary>
        Public Function GetNumber() As String
            Dim returnValue As String = String.Empty
            Select Case TableId
                Case TableId.Document
                    returnValue = Document.Number
                Case TableId.File
                    returnValue = File.Number
                Case TableId.Person, TableId.Company, TableId.Contact
                    returnValue = Contact.Account
                Case TableId.Task
                    returnValue = Task.NotificationId.ToString
                Case TableId.WFForm
                    returnValue = WFForm.FormId.ToString
                Case TableId.Note
                Case TableId.TrashItem
                Case TableId.History
            End Select
            Return returnValue
        End Function


        ''' <summary>
        ''' Collects every field of the record into one dictionary. Each custom field in the shared
        ''' list goes in first under its own name, then the built-in fields of the table's band
        ''' under their enum names, then the conversation entry and the workflowStarter picker
        ''' entries. Picker fields add their "&lt;field&gt;.&lt;built-in&gt;" entries right after
        ''' their own entry. The method also sets ParentRecordId and ParentTableId for documents,
        ''' workflow forms and persons with a primary company.
        ''' </summary>
        Public Function GetGartaniaFields() As GartaNiaDictionary(Of String, String)
            Dim gartaNiaFields = New GartaNiaDictionary(Of String, String)
            ' Fields is Nothing only when its loader returns Nothing, and the custom fields are
            ' then skipped.
            If Fields IsNot Nothing Then
                For Each field In Fields
                    AppendCustomFieldInformation(gartaNiaFields, field)
                Next
            End If
            Dim startIndex As GartaniaBuiltInField
            Dim gartaniaBuiltInFields As GartaniaBuiltInField
            ' Each table selects a band of GartaniaBuiltInField by its start and end markers, and
            ' the typed object is re-read from ICustomDataObject. For User and for tables with no
            ' case here, both bounds stay 0, so the loop below does not run.
            Select Case TableId
                Case TableId.Document
                    startIndex = GartaniaBuiltInField.StartDocument
                    gartaniaBuiltInFields = GartaniaBuiltInField.EndDocument
                    Document = CType(Me.ICustomDataObject, Document)
                    ' A document's parent is its folder, so GetParentObjectPrefix later yields
                    ' "file_".
                    ParentRecordId = Document.FileId
                    ParentTableId = Enums.TableId.File

                Case TableId.File
                    startIndex = GartaniaBuiltInField.StartFolder
                    gartaniaBuiltInFields = GartaniaBuiltInField.EndFolder
                    File = CType(Me.ICustomDataObject, File)
                Case TableId.Person, TableId.Company, TableId.Contact
                    startIndex = GartaniaBuiltInField.StartCompany
                    ' One band, from StartCompany to EndPerson, serves persons, companies and
                    ' plain contacts alike; which built-in fields it covers depends on how the
                    ' enum is numbered.
                    gartaniaBuiltInFields = GartaniaBuiltInField.EndPerson
                    Contact = CType(Me.ICustomDataObject, GartaNia.Fundamentals.Model.AddressBook.Contact)
                    If TypeOf Contact Is Person Then
                        Dim person = CType(Contact, Person)
                        ' A person without a primary company (an id of 0 or less) leaves the
                        ' parent fields as they were.
                        If (person.PrimaryCompanyId > 0) Then
                            'We do not take the history-part of the company (ShowDisplayValue)
                            ParentRecordId = person.PrimaryCompanyId
                            ParentTableId = Enums.TableId.Company
                        End If
                    End If

                Case TableId.Task
                    startIndex = GartaniaBuiltInField.StartTask
                    gartaniaBuiltInFields = GartaniaBuiltInField.EndTask
                    Task = CType(Me.ICustomDataObject, TaskNotification)

                Case TableId.WFForm
                    startIndex = GartaniaBuiltInField.StartWfForm
                    gartaniaBuiltInFields = GartaniaBuiltInField.EndWfForm
                    WFForm = CType(Me.ICustomDataObject, GartaNia.Fundamentals.Model.WFForm.FormData)
                    ' A workflow form's parent is the folder it belongs to.
                    ParentRecordId = WFForm.FileId
                    ParentTableId = Enums.TableId.File
                Case TableId.Note
                Case TableId.TrashItem
                Case TableId.History
            End Select
            ' The markers themselves are skipped. If StartTask were 100 and EndTask 120, the loop
            ' would visit 101 to 119. IsDefined then skips any numbers the enum leaves unused.
            For li As GartaniaBuiltInField = startIndex + 1 To gartaniaBuiltInFields - 1
                If [Enum].IsDefined(GetType(GartaniaBuiltInField), li) Then


                    If EditableSystemFieldsOnly Then
                        If AttributeMethods.HasAttribute(Of WorkflowEditableAttribute)(li) Then
                            Call AppendSystemFieldInformation(gartaNiaFields, li)
                        End If
                    Else
                        ' Besides the attribute checks, any field whose enum name contains "time"
                        ' in any letter case is left out, such as ProjectCreatedTime or
                        ' DocumentLastEditedTime. Those fields can still be read through
                        ' GetSystemFieldValue.
                        If AttributeMethods.IsFieldExtractorSupported(li) AndAlso Not AttributeMethods.IsNotSupportedInFieldExtractor(li) AndAlso Not li.ToString.ToLower.Contains("time") Then
                            Call AppendSystemFieldInformation(gartaNiaFields, li)
                        End If
                    End If

                End If
            Next
            ' The conversation entry is added for every table except Task and is keyed by the enum
            ' name. Its value is read through GetSystemFieldValue; the task reader maps
            ' TaskConversation to GetConversationValue, which gives "" for tables without a
            ' conversation list.
            If TableId <> Enums.TableId.Task Then
                Dim taskConversation As String = [Enum].GetName(GetType(GartaniaBuiltInField), GartaniaBuiltInField.TaskConversation)
                gartaNiaFields.Add(taskConversation, GetSystemFieldValue(GartaniaBuiltInField.TaskConversation))
            End If

            ' Only the "workflowStarter.<built-in>" entries are produced, and only when
            ' LoadUserPickerSystemFields is True. No plain "workflowStarter" key is added.
            AppendFieldUserPickerInformation(gartaNiaFields, "workflowStarter", WorkflowStarterId.ToString)

            Return gartaNiaFields
        End Function

        ''' <summary>
        ''' Reads one custom field from a raw XML string with no bound record. A temporary extractor
        ''' over the given parts (an empty list when Nothing) parses the XML, with SkipMinDates on.
        ''' Each call gets a fresh extractor, so the once-per-instance parse never carries over
        ''' between calls.
        ''' </summary>
        Public Shared Function GetCustomFieldValue(provider As Provider, customData As String, field As Model.MetaForms.Field, parts As GartaNiaObjectList(Of Part.Part), showDisplayValue As Boolean, pattern As String) As String
            If parts Is Nothing Then
                parts = New GartaNiaObjectList(Of Part.Part)
            End If
            Dim fieldExtractor As New FieldExtractor(provider, parts, showDisplayValue) With {
                .SkipMinDates = True
            }
            Return fieldExtractor.GetCustomFieldValue(customData, field, pattern)
        End Function

        ''' <summary>
        ''' Finds the field by name, ignoring case, and reads it from the record's CustomData. It
        ''' returns Nothing when the name matches no field. The XML is parsed on the first such call
        ''' and reused afterwards.
        ''' </summary>
        Public Function GetCustomFieldValue(name As String) As String
            If Fields IsNot Nothing Then
                name = name.ToLower
                For Each field In Fields
                    If field.Name.ToLower = name Then
                        Return GetCustomFieldValue(ICustomDataObject.CustomData, field)
                    End If
                Next
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Reads from the already parsed CustomDataNode without parsing anything. Before any custom
        ''' data has been loaded, that node is Nothing and so is the result.
        ''' </summary>
        Public Function GetCustomFieldValueByCustomDataNode(name As String) As String
            If Fields IsNot Nothing Then
                name = name.ToLower
                For Each field In Fields
                    If field.Name.ToLower = name Then
                        Return GetCustomFieldValue(CustomDataNode, field)
                    End If
                Next
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Forces the next Fields read, in any instance, to reload the shared list.
        ''' </summary>
        Public Shared Sub ResetFields()
            _Fields = Nothing
        End Sub

        ''' <summary>
        ''' Joins the parts attached to this picker field whose PartTableId is in the given list.
        ''' Display mode gives names separated by "; " with the final separator cut, for example
        ''' "Sales; Support". Raw mode gives ids separated by spaces, for example "12 34". No match
        ''' gives "".
        ''' </summary>
        Public Function GetPickerValueAsString(field As Model.MetaForms.Field, tableIdList As Enums.TableId()) As String
            Dim returnString As String = String.Empty
            Dim singleString As String = String.Empty
            If Parts IsNot Nothing Then
                For Each partItem In Parts
                    If partItem.FieldName.ToLower = field.Name.ToLower Then
                        Dim foundPartTableId As Boolean = False
                        For Each itemTableId In tableIdList
                            'Because the tableId could be a contact instead of person or company
                            If itemTableId = partItem.PartTableId Then
                                foundPartTableId = True
                            End If
                        Next
                        If foundPartTableId Then
                            If ShowDisplayValue Then
                                singleString = partItem.DisplayName & "; "
                            Else
                                singleString = " " & partItem.PartRecordId
                            End If
                            returnString = returnString & singleString

                        End If
                    End If
                Next
            End If
            ' The last two characters are the trailing "; ". With a single part whose display name
            ' is empty, the text is "; ", which is only two characters long, so the Else branch
            ' trims the spaces and returns ";".
            If returnString.Length > 2 AndAlso ShowDisplayValue Then
                Return returnString.Substring(0, returnString.Length - 2).Trim
            Else
                Return returnString.Trim(New Char() {CChar(" ")})
            End If
        End Function

        ''' <summary>
        ''' Turns stored date text into display text or an OA number. Text that parses as a number,
        ''' with ',' or '.' as the decimal mark, is taken as an OA date, so "45296,5" becomes
        ''' 45296.5. Anything else goes through Date.Parse with the invariant culture. Text made
        ''' only of digits, such as a bare year, therefore parses as an OA day number rather than as
        ''' a year.
        ''' </summary>
        Private Function GetCustomDate(dateText As String, Optional pattern As String = "") As String
            Dim returnValue As String = String.Empty

            If String.IsNullOrEmpty(dateText) Then
                Return String.Empty
            End If
            Try
                Dim dateTime As DateTime
                Dim oaDate As Double
                If Double.TryParse(dateText.Replace(",", "."), Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, oaDate) Then
                    ' Handle string containing oa date (double value)
                    dateTime = Date.FromOADate(oaDate)
                Else
                    ' Handle string containing date
                    dateTime = Date.Parse(dateText, System.Globalization.CultureInfo.InvariantCulture)
                End If


                ' With the threshold at 3, a stored OA value of 2.5 counts as unset, while 3.5 is
                ' converted and formatted.
                If Me.SkipMinDates AndAlso dateTime.ToOADate <= 3 Then
                    If ShowDisplayValue Then
                        returnValue = String.Empty
                    Else
                        returnValue = Nothing
                    End If
                Else
                    ' The offset or time zone is applied before either kind of output, so the
                    ' display text and the OA number both show local time.
                    dateTime = AddLocalOffsetHours(dateTime)
                    If ShowDisplayValue Then
                        If String.IsNullOrEmpty(pattern) Then

                            ' Custom dates default to day-month-year with no time, whereas
                            ' built-in dates in GetBuiltInDate default to a pattern that includes
                            ' the time.
                            returnValue = dateTime.ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture)
                        Else
                            returnValue = dateTime.ToString(pattern, System.Globalization.CultureInfo.InvariantCulture)
                        End If
                    Else

                        If DatePartOnly Then
                            returnValue = dateTime.Date.ToOADate.ToString(System.Globalization.CultureInfo.InvariantCulture)
                        Else
                            returnValue = dateTime.ToOADate.ToString(System.Globalization.CultureInfo.InvariantCulture)
                        End If
                    End If
                End If

            Catch ex As Exception
                returnValue = dateText
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' Formats a stored number with a .NET numeric pattern; with no pattern the text comes back
        ''' untouched and is never parsed. Both '.' and ',' are first replaced by the current
        ''' culture's decimal separator, so "12.5" and "12,5" parse alike. Text that has both a
        ''' group mark and a decimal mark, such as "1.234,5", ends up with two decimal separators,
        ''' and Double.Parse throws.
        ''' </summary>
        Public Shared Function GetNumericValueAsString(numericString As String, pattern As String, cultureName As String) As String
            If Not String.IsNullOrEmpty(pattern) Then
                Dim cultureInfo As Globalization.CultureInfo = If(String.IsNullOrEmpty(cultureName), Globalization.CultureInfo.CurrentCulture, New Globalization.CultureInfo(cultureName))
                Dim checkDouble As Double = Double.Parse(numericString.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator).Replace(",", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
                ' The output uses the named culture when one is given and the current culture
                ' otherwise, while parsing always uses the current culture.
                If Not String.IsNullOrEmpty(cultureName) Then
                    Return checkDouble.ToString(pattern, cultureInfo)
                Else
                    Return checkDouble.ToString(pattern)
                End If

            End If
            Return numericString
        End Function
        ''' <summary>
        ''' The node form of the formatter above, used for text and grid fields in display mode.
        ''' </summary>
        Private Shared Function GetNumericValueAsString(node As XmlNode, Optional pattern As String = "", Optional cultureName As String = "") As String
            Return GetNumericValueAsString(node.InnerText, pattern, cultureName)
        End Function
        ''' <summary>
        ''' Only the exact text "0" counts as False; any other text, empty text included, counts as
        ''' True. Display mode returns the yes or no label, or its key when ShowLabelPlaceholder is
        ''' set. Raw mode returns "False" or "True" from Boolean.ToString.
        ''' </summary>
        Private Function GetCheckBoxAsString(node As XmlNode) As String
            Dim result As Boolean

            If ShowDisplayValue Then

                Dim userId As Integer
                If Provider.CurrentUser IsNot Nothing Then
                    userId = Provider.CurrentUser.UserId
                End If

                If node.InnerText = "0" Then
                    result = False
                    If ShowLabelPlaceholder Then
                        Return "@General_no"
                    Else
                        Return Label.GetLabel("@General_no", Provider)
                    End If
                Else
                    result = True
                    If ShowLabelPlaceholder Then
                        Return "@general_yes"
                    Else
                        Return Label.GetLabel("@General_yes", Provider)
                    End If
                End If
            Else
                If node.InnerText = "0" Then
                    result = False
                    Return result.ToString
                Else
                    result = True
                    Return result.ToString
                End If
            End If
        End Function

        Private Shared Property DebugGetCheckBoxAsStringCounter As Integer = 0
        Private Shared Property DebugPreviouseStr As String = String.Empty
        Private Shared Property DebugLastCheck As Date = Nothing
        Private Shared Property DebugPreviouseUserid As Integer = 0
        Private Sub DebugCheckBooleanLabel(lblString As String, boolNode As Boolean)

        End Sub

        ''' <summary>
        ''' Adds the custom field's value under its name. For user and contact pickers, the
        ''' dictionary entry keeps the value just added, display text included. The local fieldValue
        ''' is then swapped for the raw ids, because the nested picker extractor needs an id to load
        ''' the picked record.
        ''' </summary>
        Private Sub AppendCustomFieldInformation(gartaNiaFields As GartaNiaDictionary(Of String, String), field As Field)
            ' custom data field

            Dim fieldValue As String = GetCustomFieldValue(ICustomDataObject.CustomData, field)


            gartaNiaFields.Add(field.Name, fieldValue)


            If field.Type = BaseFieldType.User Then

                Call GetCustomFieldSystemValue(field, fieldValue)

                Call AppendFieldUserPickerInformation(gartaNiaFields, field.Name, fieldValue)
            Else
                If field.Type = BaseFieldType.Contact Then
                    Call GetCustomFieldSystemValue(field, fieldValue)

                    Call AppendFieldContactPickerInformation(gartaNiaFields, field.Type, field.Name, fieldValue)

                End If
            End If

        End Sub

        ''' <summary>
        ''' The built-in counterpart of AppendCustomFieldInformation. It adds the value under the
        ''' enum name and, for built-in fields whose base type is User, expands the user picker from
        ''' the raw id.
        ''' </summary>
        Private Sub AppendSystemFieldInformation(gartaNiaFields As GartaNiaDictionary(Of String, String), gartaniaBuiltInField As GartaniaBuiltInField)
            Dim fieldValue As String = GetSystemFieldValue(gartaniaBuiltInField)

            gartaNiaFields.Add(gartaniaBuiltInField.ToString, fieldValue)

            If Converting.ConvertToBaseFieldType(gartaniaBuiltInField) = BaseFieldType.User Then
                Call GetSystemFieldSystemValue(gartaniaBuiltInField, fieldValue)

                Call AppendFieldUserPickerInformation(gartaNiaFields, gartaniaBuiltInField.ToString, fieldValue)
            End If

        End Sub

        ''' <summary>
        ''' For a picker field "Owner" holding "12 34", this adds "Owner.&lt;built-in name&gt;" for
        ''' each supported user built-in field, all read from user 12 only. When no extractor can be
        ''' made (an empty or non-numeric value, or no such user), each entry is still added, with
        ''' "".
        ''' </summary>
        Private Sub AppendFieldUserPickerInformation(gartaNiaFields As GartaNiaDictionary(Of String, String), fieldName As String, fieldValue As String)
            'Appending the User-Picker also, we do take the system fields only.
            If LoadUserPickerSystemFields Then
                Dim fieldExtractorForPicker As FieldExtractor = GetFieldExtractorForPicker(BaseFieldType.User, fieldValue)
                For li As GartaniaBuiltInField = GartaniaBuiltInField.StartSystemUser + 1 To GartaniaBuiltInField.EndSystemUser - 1
                    If [Enum].IsDefined(GetType(GartaniaBuiltInField), li) Then
                        If AttributeMethods.IsFieldExtractorSupported(li) AndAlso Not AttributeMethods.IsNotSupportedInFieldExtractor(li) Then
                            Dim userValue As String = ""
                            If fieldExtractorForPicker IsNot Nothing Then
                                userValue = fieldExtractorForPicker.GetSystemFieldValue(li)
                            End If

                            gartaNiaFields.Add($"{fieldName}.{li.ToString}", userValue)
                        End If
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' The contact-picker counterpart of the user expansion, walking the contact band.
        ''' fieldType is passed on so that GetFieldExtractorForPicker loads a contact.
        ''' </summary>
        Private Sub AppendFieldContactPickerInformation(gartaNiaFields As GartaNiaDictionary(Of String, String), fieldType As BaseFieldType, fieldName As String, fieldValue As String)
            If LoadContactPickerSystemFields Then
                Dim fieldExtractorForPicker As FieldExtractor = GetFieldExtractorForPicker(fieldType, fieldValue)
                For li As GartaniaBuiltInField = GartaniaBuiltInField.StartContact + 1 To GartaniaBuiltInField.EndContact - 1
                    If [Enum].IsDefined(GetType(GartaniaBuiltInField), li) Then
                        If AttributeMethods.IsFieldExtractorSupported(li) AndAlso Not AttributeMethods.IsNotSupportedInFieldExtractor(li) Then
                            Dim userValue As String = ""
                            If fieldExtractorForPicker IsNot Nothing Then
                                userValue = fieldExtractorForPicker.GetSystemFieldValue(li)
                            End If

                            gartaNiaFields.Add($"{fieldName}.{li.ToString}", userValue)
                        End If
                    End If
                Next
            End If
        End Sub


        ''' <summary>
        ''' In display mode, re-reads a custom field in raw mode so that fieldValue ends up holding
        ''' ids rather than names. In raw mode fieldValue already holds the raw value and is left
        ''' alone. The mode is set back to True because it was True on entry.
        ''' </summary>
        Private Sub GetCustomFieldSystemValue(field As Model.MetaForms.Field, ByRef fieldValue As String)


            If ShowDisplayValue Then
                _ShowDisplayValue = False
                fieldValue = GetCustomFieldValue(ICustomDataObject.CustomData, field)
                _ShowDisplayValue = True
            End If
        End Sub
        ''' <summary>
        ''' The same raw re-read for a built-in field.
        ''' </summary>
        Private Sub GetSystemFieldSystemValue(gartaniaBuiltInField As GartaniaBuiltInField, ByRef fieldValue As String)


            If ShowDisplayValue Then
                _ShowDisplayValue = False
                fieldValue = GetSystemFieldValue(gartaniaBuiltInField)
                _ShowDisplayValue = True
            End If
        End Sub

        ''' <summary>
        ''' Only the first space-separated token is used as the id, so a picker holding "12 34"
        ''' gives an extractor for record 12 only. Empty or non-numeric values, and ids that load
        ''' nothing, return Nothing. The Name of Cultrure is passed on, or an empty name when it is not set. The nested
        ''' extractor keeps the shared field list (resetFields False) and copies ShowDisplayValue.
        ''' </summary>
        Private Function GetFieldExtractorForPicker(fieldType As BaseFieldType, fieldValue As String) As FieldExtractor
            Dim pickerExtractor As FieldExtractor = Nothing

            Dim pickerCustomerId As Integer
            If Not String.IsNullOrEmpty(fieldValue) Then
                If fieldValue.Split(" "c).Count > 0 AndAlso Integer.TryParse(fieldValue.Split(" "c)(0), pickerCustomerId) Then
                    If fieldType = BaseFieldType.Contact Then
                        Dim contact As GartaNia.Fundamentals.Model.AddressBook.Contact = Nothing

                        contact = Contact.LoadById(Provider, pickerCustomerId, False, False)
                        If Not contact Is Nothing Then
                            ' The contact constructor loads a design only for persons in display
                            ' mode, so a company picked here has no designer date patterns.
                            pickerExtractor = New FieldExtractor(Provider, contact, If(Cultrure IsNot Nothing, Cultrure.Name, String.Empty), ShowDisplayValue, False)
                        End If
                    ElseIf fieldType = BaseFieldType.User Then
                        Dim user As User = Nothing

                        user = User.LoadById(Provider, pickerCustomerId, False, False)
                        If Not user Is Nothing Then
                            pickerExtractor = New FieldExtractor(Provider, user, If(Cultrure IsNot Nothing, Cultrure.Name, String.Empty), ShowDisplayValue, False)
                        End If
                    End If

                End If
            End If

            Return pickerExtractor
        End Function

        ''' <summary>
        ''' Returns Nothing for an empty string. Otherwise it parses the XML on the first call only
        ''' and reads the field from that parse. Any exception during the read gives "".
        ''' </summary>
        Public Overridable Function GetCustomFieldValue(customData As String, Field As Model.MetaForms.Field, Optional pattern As String = "", Optional cultureName As String = "") As String

            If String.IsNullOrEmpty(customData) Then
                Return Nothing
            End If

            Try

                If Not IsCustomDataLoaded Then
                    LoadCustomData(customData)
                End If

                Return GetCustomFieldValue(CustomDataNode, Field, pattern, cultureName)

            Catch ex As Exception
            End Try
            Return String.Empty
        End Function

        ''' <summary>
        ''' Can be called directly to preload the XML. The tag name lookup is case-sensitive, so
        ''' only a lowercase "customdata" element is found, and Item(0) is Nothing when there is
        ''' none. Invalid XML leaves CustomDataNode at Nothing.
        ''' </summary>
        Public Sub LoadCustomData(customData As String)
            Try
                _IsCustomdataLoaded = True
                If Not String.IsNullOrEmpty(customData) Then
                    Dim xmlDocument As New XmlDocument()
                    xmlDocument.LoadXml(customData)
                    CustomDataNode = xmlDocument.GetElementsByTagName("customdata").Item(0)
                End If
            Catch ex As Exception
                CustomDataNode = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Searches only the direct children of inputNode, comparing names ignoring case after
        ''' GetRealFieldName, and returns the first match or Nothing. For example, a field named
        ''' SenderAddress looks for a child named outlookFrom.
        ''' </summary>
        Public Function GetNodeFromCustomData(inputNode As XmlNode, field As Model.MetaForms.Field) As XmlNode
            For Each node As XmlNode In inputNode.ChildNodes
                Dim fieldName As String = GetRealFieldName(field.Name)

                If node.Name.ToLower() = fieldName.ToLower() Then
                    Return node
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The SenderAddress column is stored under the element name "outlookFrom"; every other
        ''' name maps to itself.
        ''' </summary>
        Private Function GetRealFieldName(fieldName As String) As String
            If fieldName.ToLower = ColumnViewDedicatedField.SenderAddress.ToString.ToLower Then
                Return "outlookFrom"
            Else
                Return fieldName
            End If
        End Function

        ''' <summary>
        ''' For the SenderAddress field, cuts the text at the first "(", so "Sales desk (external)"
        ''' becomes "Sales desk " with the space kept. Other fields pass through unchanged.
        ''' </summary>
        Private Function GetFieldSpecialValue(fieldName As String, fieldValue As String) As String
            If fieldName.ToLower = ColumnViewDedicatedField.SenderAddress.ToString.ToLower Then
                If fieldValue.Contains("(") Then
                    fieldValue = fieldValue.Substring(0, fieldValue.IndexOf("("))
                End If
                Return fieldValue
            Else
                Return fieldValue
            End If
        End Function

        ''' <summary>
        ''' Builds one ObjectCustomFieldValue for each formula field of the design given by
        ''' DesignId, reading each one in raw mode. It returns Nothing when DesignId is 0 or when
        ''' the design's fields fail to load. The element built here stays empty: for formula fields
        ''' the read uses it only for its null check and takes the value from OfficeInteraction. If
        ''' ObjectCustomFields is set, its values still win.
        ''' </summary>
        Public Function GetFormulaFieldsValues() As GartaNiaObjectList(Of ObjectCustomFieldValue)
            Dim fields = New GartaNiaObjectList(Of Field)
            If DesignId = 0 Then
                Return Nothing
            Else
                fields = Field.LoadById(Provider, Me.DesignId)


                If fields IsNot Nothing Then

                    Dim objectCustomFieldValues As New GartaNiaObjectList(Of ObjectCustomFieldValue)
                    Dim xmlDocument = New XmlDocument()
                    Dim customDataNode As XmlElement = xmlDocument.CreateElement("customData")
                    xmlDocument.AppendChild(customDataNode)

                    For Each field In fields
                        If field.Type = BaseFieldType.HasFormula Then
                            'customData like xmlDocumennt.innerXml will not work when there are 2 levels off custom-data obejct. In that case we need two levels of fields


                            Dim customFieldValue = ObjectCustomFieldValue.Create(Provider)
                            Dim valueTableId = Me.TableId
                            ' Persons and companies are stored under the Contact table in these
                            ' values.
                            If Me.TableId = Enums.TableId.Person OrElse Me.TableId = Enums.TableId.Company Then
                                valueTableId = Enums.TableId.Contact
                            End If
                            With customFieldValue
                                .RecordId = Me.RecordId
                                .TableId = valueTableId
                                .FieldName = field.Name.ToLower
                                ' Display mode is turned off for this read and then restored.
                                Dim previousShowDisplayValue As Boolean = ShowDisplayValue
                                ShowDisplayValue = False
                                .RawValue = GetCustomFieldValue(xmlDocument.DocumentElement, field)
                                ShowDisplayValue = previousShowDisplayValue
                                ' An empty or Nothing result is stored as "" in both RawValue and
                                ' Value.
                                If String.IsNullOrEmpty(.RawValue) Then
                                    .RawValue = ""
                                End If
                                .Value = .RawValue
                            End With
                            objectCustomFieldValues.Add(customFieldValue)
                        End If

                    Next
                    Return objectCustomFieldValues
                End If
            End If


            Return Nothing

        End Function

        ''' <summary>
        ''' Dispatches on field.Type, and the first matching If returns. Options, dates, checkboxes,
        ''' text and the default case read the matching child node of inputNode. User, contact and
        ''' country pickers read from FieldExtractorCache or Parts instead, and formula fields go to
        ''' OfficeInteraction. A missing node, an invalid option id or any exception ends at
        ''' exit_point and returns "". A Nothing inputNode returns Nothing.
        ''' </summary>
        Public Overridable Function GetCustomFieldValue(inputNode As XmlNode, field As Model.MetaForms.Field, Optional pattern As String = "", Optional cultureName As String = "") As String

            If inputNode Is Nothing Then
                Return Nothing
            End If

            Try


                ' Errors while searching ObjectCustomFields are ignored, and the normal read
                ' follows.
                If Me.ObjectCustomFields IsNot Nothing Then
                    Dim list = (From n In Me.ObjectCustomFields Where n.FieldName.ToLower = field.Name.ToLower).ToList
                    If list IsNot Nothing AndAlso list.Count > 0 Then
                        Return list.Item(0).Value
                    End If

                End If

            Catch ex As Exception

            End Try

            Try


                Dim customData As String = ""
                ' The record's own CustomData and object type come from the first of Document,
                ' File and Contact. With none of them, or with no OfficeInteraction, the result is
                ' "".
                If field.Type = BaseFieldType.HasFormula Then
                    Dim objectType As Merge.OfficeInteractionBase.ObjectType
                    If Me.Document IsNot Nothing Then
                        customData = Me.Document.CustomData
                        objectType = Merge.OfficeInteractionBase.ObjectType.Document
                    Else
                        If Me.File IsNot Nothing Then
                            customData = Me.File.CustomData
                            objectType = Merge.OfficeInteractionBase.ObjectType.File
                        Else
                            If Contact IsNot Nothing Then
                                customData = Contact.CustomData
                                objectType = Merge.OfficeInteractionBase.ObjectType.Contact
                            End If
                        End If
                    End If
                    If OfficeInteraction IsNot Nothing Then
                        Return OfficeInteraction.GetCustomFieldValue(customData, field, objectType, pattern, cultureName, Document, File, Contact, ShowDisplayValue)
                    End If
                    Return ""
                End If

                If field.Type = BaseFieldType.CheckBox Then
                    Dim customFieldNode As XmlNode = GetNodeFromCustomData(inputNode, field)
                    If customFieldNode Is Nothing Then
                        GoTo exit_point
                    End If
                    Return GetCheckBoxAsString(customFieldNode)
                End If


                If field.Type = BaseFieldType.DropdownList Then
                    Dim customFieldNode As XmlNode = GetNodeFromCustomData(inputNode, field)
                    Dim valueId As Integer
                    ' An empty, non-numeric, zero or negative stored id counts as no selection and
                    ' gives "".
                    If customFieldNode Is Nothing OrElse Not Integer.TryParse(customFieldNode.InnerText, valueId) OrElse valueId <= 0 Then
                        GoTo exit_point
                    End If

                    If ShowDisplayValue Then
                        ' Display mode maps the id to the option's text through GetValueById; an
                        ' id with no matching option gives "".
                        Dim item = field.GetValueById(valueId)
                        If item Is Nothing Then
                            GoTo exit_point
                        End If
                        If ShowLabelPlaceholder Then
                            Return item.Text
                        Else
                            Return Label.GetLabel(item.Text, Provider)
                        End If
                    Else
                        Return customFieldNode.InnerText
                    End If
                End If

                If field.Type = BaseFieldType.Date Then
                    Dim customFieldNode As XmlNode = GetNodeFromCustomData(inputNode, field)
                    If customFieldNode Is Nothing Then
                        GoTo exit_point
                    End If

                    ' The pattern argument is passed on to GetCustomDate, which falls back to its
                    ' day-month-year default when none is given.
                    Return GetCustomDate(customFieldNode.InnerText, pattern)
                End If

                ' Radio buttons follow the same rules as dropdown lists.
                If field.Type = BaseFieldType.RadioButton Then
                    Dim customFieldNode As XmlNode = GetNodeFromCustomData(inputNode, field)
                    Dim valueId As Integer
                    If customFieldNode Is Nothing OrElse Not Integer.TryParse(customFieldNode.InnerText, valueId) OrElse valueId <= 0 Then
                        GoTo exit_point
                    End If

                    If ShowDisplayValue Then
                        Dim item = field.GetValueById(valueId)
                        If item Is Nothing Then
                            GoTo exit_point
                        End If
                        If ShowLabelPlaceholder Then
                            Return item.Text
                        Else
                            Return Label.GetLabel(item.Text, Provider)
                        End If
                    Else
                        Return customFieldNode.InnerText
                    End If
                End If

                If field.Type = BaseFieldType.User Then

                    ' With a cache, the text comes from the cache for this record and field.
                    ' Otherwise only parts from the User table count.
                    If FieldExtractorCache IsNot Nothing Then
                        Return FieldExtractorCache.GetPartToString(RecordId, TableId, field.Name)
                    Else
                        Return GetPickerValueAsString(field, {Enums.TableId.User})
                    End If

                End If


                ' In display mode, the text is formatted as a number when a pattern is given and
                ' returned unchanged when none is. Raw mode returns the text only when it parses
                ' as an Integer: "12" stays "12", while "1.5" or "abc" give "".
                If field.Type = BaseFieldType.Grid OrElse field.Type = BaseFieldType.Text Then
                    Dim customFieldNode As XmlNode = GetNodeFromCustomData(inputNode, field)

                    If customFieldNode Is Nothing Then
                        GoTo exit_point
                    End If
                    If ShowDisplayValue Then
                        Return GetNumericValueAsString(customFieldNode, pattern, cultureName)
                    End If

                    'for show display value=false
                    Dim v As Integer
                    If customFieldNode Is Nothing OrElse Not Integer.TryParse(customFieldNode.InnerText, v) Then
                        GoTo exit_point
                    End If
                    Return customFieldNode.InnerText
                End If


                If field.Type = BaseFieldType.Contact Then

                    If FieldExtractorCache IsNot Nothing Then
                        Return FieldExtractorCache.GetPartToString(RecordId, TableId, field.Name)
                    Else
                        ' Contact pickers accept parts from the Person, Company and Contact
                        ' tables.
                        Return GetPickerValueAsString(field, {Enums.TableId.Person, Enums.TableId.Company, Enums.TableId.Contact})
                    End If

                End If


                ' The stored text holds option ids separated by spaces. Display mode gives each
                ' known id's text followed by "; ", such as "Red; Blue; " with the last separator
                ' kept, and Nothing when no id resolves. Raw mode wraps the ids in dots, so "3 7"
                ' becomes ".3.7."; a substring test for ".3." then matches id 3 but not 13.
                If field.Type = BaseFieldType.MultiSelectionPickList Then
                    Dim customFieldNode As XmlNode = GetNodeFromCustomData(inputNode, field)

                    If customFieldNode Is Nothing Then
                        GoTo exit_point
                    End If
                    If ShowDisplayValue Then

                        Dim valueSplitted() As String = Nothing
                        Dim returnString As String
                        If Not String.IsNullOrEmpty(customFieldNode.InnerText) Then
                            valueSplitted = customFieldNode.InnerText.Split(New Char() {CChar(" ")})
                            For valueCount = 0 To valueSplitted.Length - 1
                                Dim valueId As Integer
                                If Integer.TryParse(valueSplitted(valueCount), valueId) AndAlso valueId > 0 Then
                                    Dim item As Model.MetaForms.Value = field.GetValueById(valueId)
                                    If item IsNot Nothing Then
                                        If ShowLabelPlaceholder Then
                                            returnString = returnString & item.Text & "; "
                                        Else
                                            returnString = returnString & Label.GetLabel(item.Text, Provider) & "; "
                                        End If

                                    End If

                                End If
                            Next
                        End If
                        Return returnString
                    Else
                        Return "." & customFieldNode.InnerText.Replace(" ", ".") & "."
                    End If
                End If
                If field.Type = BaseFieldType.Countries Then
                    If FieldExtractorCache IsNot Nothing Then
                        Return FieldExtractorCache.GetPartToString(RecordId, TableId, field.Name)
                    Else
                        ' Country pickers read their parts from the Group table.
                        Return GetPickerValueAsString(field, {Enums.TableId.Group})
                    End If
                End If

                ' Display mode parses the stored text as XML and returns the InnerText of its
                ' top-level element. Raw mode returns the XML text as stored.
                If field.Type = BaseFieldType.ConversationHistory Then
                    Dim customFieldNode As XmlNode = GetNodeFromCustomData(inputNode, field)
                    If customFieldNode Is Nothing Then
                        GoTo exit_point
                    End If
                    Dim returnValue As String = customFieldNode.InnerText


                    If ShowDisplayValue AndAlso Not String.IsNullOrEmpty(returnValue) Then
                        Dim xmlDoc As New XmlDocument
                        ' Stored text that is not valid XML throws here, and the outer Catch turns
                        ' that into "".
                        xmlDoc.InnerXml = returnValue
                        For Each xmlElement As XmlElement In xmlDoc.ChildNodes
                            returnValue = xmlElement.InnerText
                        Next
                    End If
                    Return returnValue
                End If

                ' Display mode treats the stored text as contact ids, loads those contacts and
                ' joins their display names with ";" and no space. Raw mode returns the stored
                ' text.
                If field.Type = BaseFieldType.HyperLink Then
                    Dim customFieldNode As XmlNode = GetNodeFromCustomData(inputNode, field)
                    If customFieldNode Is Nothing Then
                        GoTo exit_point
                    End If

                    If ShowDisplayValue Then

                        Dim contactIds = customFieldNode.InnerText
                        If Not String.IsNullOrEmpty(contactIds) Then
                            Dim contacts = Contact.LoadByIds(Provider, contactIds, False)
                            If contacts Is Nothing Then
                                GoTo exit_point
                            End If
                            Dim displayNameList As New List(Of String)
                            For Each contactItem In contacts
                                displayNameList.Add(contactItem.DisplayName)
                            Next
                            Return String.Join(";", displayNameList.ToArray)
                        Else
                            Return String.Empty
                        End If
                    End If
                    Return customFieldNode.InnerText
                Else

                    ' Every type not handled above lands here. It returns the node text after the
                    ' SenderAddress trimming in GetFieldSpecialValue, and a missing node gives "".
                    Dim customFieldNode As XmlNode = GetNodeFromCustomData(inputNode, field)
                    If customFieldNode IsNot Nothing Then
                        Return GetFieldSpecialValue(field.Name, customFieldNode.InnerText)

                    End If

                End If


exit_point:


            Catch ex As Exception

            End Try

            Return String.Empty
        End Function

        ''' <summary>
        ''' Walks the older layout tab by tab, then each container on the tab, then each control in
        ''' that container. It returns the first control bound to the built-in field, or Nothing.
        ''' </summary>
        Private Function GetBuiltInControl(builtInFieldType As BuiltInField, design As TabControl) As BuiltInControl
            If design Is Nothing Then
                Return Nothing
            Else
                For Each tabItem In design.Items
                    For Each TabContainerControl As XamlContainerControl In tabItem.Controls
                        For Each xamlControl In TabContainerControl.Controls
                            If xamlControl.BuiltInField = builtInFieldType Then
                                Return CType(xamlControl, BuiltInControl)
                            End If

                        Next
                    Next
                Next
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' The newer layout has no container level: its controls sit directly on each tab item.
        ''' </summary>
        Private Function GetBuiltInControl(builtInFieldType As BuiltInField, newDesign As Model.Designer.TabControl) As Model.Designer.BuiltInControl
            If newDesign IsNot Nothing Then


                For Each tabItem In newDesign.Items
                    For Each xamlControl In tabItem.Controls
                        If xamlControl.BuiltInField = builtInFieldType Then
                            Return CType(xamlControl, Model.Designer.BuiltInControl)
                        End If
                    Next
                Next
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Shifts a stored date into the user's local time. Dates that fall within the first day
        ''' after Date.MinValue come back unchanged, so Date.MinValue itself stays as it is, while a
        ''' date exactly one day later is shifted.
        ''' </summary>
        Protected Function AddLocalOffsetHours(dateTime As Date) As Date
            Dim datetimeCheck As Date = Date.MinValue
            If (dateTime < datetimeCheck.AddHours(24)) Then
                'For the first date (realdate is 1900-01-01 )
                Return dateTime
            End If
            If UserTimeZone Is Nothing Then
                ' With no time zone set, GartaNiaDate.AddLocalOffsetHours applies the fixed summer
                ' and winter hour offsets.
                Return GartaNiaDate.AddLocalOffsetHours(dateTime, LocalOffsetHoursSummer, LocalOffsetHoursWinter)
            End If
            ' ConvertTimeFromUtc throws an ArgumentException for a date whose Kind is Local, so
            ' dates that reach this line must be UTC or unspecified.
            Return TimeZoneInfo.ConvertTimeFromUtc(dateTime, UserTimeZone)

        End Function

        ''' <summary>
        ''' Marked Obsolete with the error flag set, so any call to it fails to compile.
        ''' </summary>
        <Obsolete("Public Shared Function GetSystemFieldValue seems to be never used", True)>
        Public Shared Function GetSystemFieldValue(document As Document, showDisplayValue As Boolean, enumItem As GartaniaBuiltInField) As String
            Return New FieldExtractor(document, showDisplayValue, Nothing) With {
                .SkipMinDates = True
            }.GetDocumentSystemFieldValue(enumItem)
        End Function

        <Obsolete("Public Shared Function GetSystemFieldValue seems to be never used", True)>
        Public Shared Function GetSystemFieldValue(file As File, showDisplayValue As Boolean, enumItem As GartaniaBuiltInField) As String
            Return New FieldExtractor(file, showDisplayValue, Nothing) With {
               .SkipMinDates = True
           }.GetProjectSystemFieldValue(enumItem)
        End Function
        ''' <summary>
        ''' Reads one built-in field of a contact, with SkipMinDates on, through the
        ''' contact-and-cache constructor called with no provider and no cache.
        ''' </summary>
        Public Shared Function GetSystemFieldValue(contact As GartaNia.Fundamentals.Model.AddressBook.Contact, showDisplayValue As Boolean, enumItem As GartaniaBuiltInField) As String
            Return New FieldExtractor(Nothing, contact, showDisplayValue, Nothing) With {
                .SkipMinDates = True
            }.GetSystemFieldValue(enumItem)
        End Function

        ''' <summary>
        ''' Formats a built-in date. Display mode uses the pattern of the designer control bound to
        ''' builtInField. If there is no such control, or its pattern is empty, it falls back to
        ''' day-month-year followed by hours, minutes and seconds. Raw mode gives the OA number as
        ''' invariant text, for example "45296.5".
        ''' </summary>
        Private Function GetBuiltInDate(objectDate As Date, builtInField As BuiltInField) As String
            Dim returnValue As String = String.Empty
            If Me.SkipMinDates AndAlso objectDate.ToOADate <= 3 Then
                If ShowDisplayValue Then
                    returnValue = String.Empty
                Else
                    returnValue = Nothing

                End If
            Else
                objectDate = AddLocalOffsetHours(objectDate)
                If ShowDisplayValue Then
                    Dim pattern As String
                    ' The older layout is used whenever it is loaded, and the newer one only when
                    ' the older is Nothing. If the newer layout is Nothing too, the default
                    ' pattern applies.
                    If GartaNiaObjectDesign IsNot Nothing Then
                        Dim builtInControl As Objects.Designer.Xaml.BuiltInControl = GetBuiltInControl(builtInField, GartaNiaObjectDesign)
                        If builtInControl Is Nothing OrElse builtInControl.Pattern = String.Empty Then

                            pattern = "dd-MM-yyyy HH:mm:ss"
                        Else
                            pattern = builtInControl.Pattern
                        End If
                    Else
                        Dim builtInControl As Model.Designer.BuiltInControl = GetBuiltInControl(builtInField, NewGartaNiaObjectDesign)
                        If builtInControl Is Nothing OrElse builtInControl.Pattern = String.Empty Then

                            pattern = "dd-MM-yyyy HH:mm:ss"
                        Else
                            pattern = builtInControl.Pattern
                        End If
                    End If

                    returnValue = objectDate.ToString(pattern, System.Globalization.CultureInfo.InvariantCulture)


                Else
                    If DatePartOnly Then
                        ' As in GetCustomDate, the raw value uses '.' as the decimal separator,
                        ' for example "45296.5".
                        returnValue = objectDate.Date.ToOADate.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    Else
                        returnValue = objectDate.ToOADate.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    End If
                End If
            End If
            Return returnValue
        End Function
        ''' <summary>
        ''' Reads folder built-in fields from File. Cases that find no user, address or manager, and
        ''' enum values with no case, return Nothing. The user sub-fields read CreatedBy,
        ''' LastEditedBy and the manager of CreatedBy.
        ''' </summary>
        Protected Overridable Function GetProjectSystemFieldValue(enumItem As GartaniaBuiltInField) As String
            Dim returnValue As String

            Select Case enumItem

                Case GartaniaBuiltInField.ProjectName
                    returnValue = File.Title
                Case GartaniaBuiltInField.ProjectDescription
                    returnValue = File.Description
                Case GartaniaBuiltInField.ProjectDisplayName
                    ' Built from the title, the number and the folder type's display-name pattern,
                    ' so the folder type must be loaded.
                    returnValue = OUItemNameFormatter.GetFileName(File.Title, File.Number, File.FileType.DisplayNamePattern)
                Case GartaniaBuiltInField.ProjectNumber
                    returnValue = File.Number
                Case GartaniaBuiltInField.ProjectCreatedDate
                    returnValue = GetBuiltInDate(File.Created, BuiltInField.ProjectCreatedDate)
                Case GartaniaBuiltInField.ProjectFinishDate
                    returnValue = GetBuiltInDate(File.FinishDate, BuiltInField.FinishDate)
                Case GartaniaBuiltInField.ProjectFinishTime
                    ' Time fields use ToShortTimeString in the thread culture and ignore
                    ' SkipMinDates and any designer pattern.
                    returnValue = AddLocalOffsetHours(File.FinishDate).ToShortTimeString

                Case GartaniaBuiltInField.ProjectCreatedBy
                    ' Display mode reuses the display-name case, which also records the user id in
                    ' LastExtractedDisplayNameUserId. Raw mode gives the creator's id. No creator
                    ' gives Nothing.
                    If File.CreatedBy IsNot Nothing Then
                        If ShowDisplayValue Then
                            returnValue = GetProjectSystemFieldValue(GartaniaBuiltInField.ProjectCreatedBy_DISPLAYNAME)
                        Else
                            returnValue = File.CreatedBy.UserId.ToString()
                        End If
                    End If
                Case GartaniaBuiltInField.ProjectCreatedBy_DISPLAYNAME
                    ' Reset first, so that a folder without a creator leaves 0 rather than the id
                    ' from an earlier read.
                    LastExtractedDisplayNameUserId = 0
                    If File.CreatedBy IsNot Nothing Then
                        LastExtractedDisplayNameUserId = File.CreatedBy.UserId
                        returnValue = File.CreatedBy.DisplayName
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_EMAIL
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.PrimaryEmailAddress IsNot Nothing Then
                        returnValue = File.CreatedBy.PrimaryEmailAddress.Address
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_PHONE
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.PrimaryPhoneNumber IsNot Nothing Then
                        returnValue = File.CreatedBy.PrimaryPhoneNumber.PhoneNumber
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_ADDRESSDISPLAY
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.PrimaryAddress IsNot Nothing Then
                        returnValue = File.CreatedBy.PrimaryAddress.AddressDisplay
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_STREET
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.PrimaryAddress IsNot Nothing Then
                        returnValue = File.CreatedBy.PrimaryAddress.Street
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_ZIPCODE
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.PrimaryAddress IsNot Nothing Then
                        returnValue = File.CreatedBy.PrimaryAddress.ZipCode
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_CITY
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.PrimaryAddress IsNot Nothing Then
                        returnValue = File.CreatedBy.PrimaryAddress.City
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_REGION
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.PrimaryAddress IsNot Nothing Then
                        returnValue = File.CreatedBy.PrimaryAddress.Region
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_COUNTRY
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.PrimaryAddress IsNot Nothing Then
                        returnValue = File.CreatedBy.PrimaryAddress.Country
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_ABBREVIATION
                    If File.CreatedBy IsNot Nothing Then
                        returnValue = File.CreatedBy.Initials
                    End If
                Case GartaniaBuiltInField.ProjectLastEditedBy_ABBREVIATION
                    If File.LastEditedBy IsNot Nothing Then
                        returnValue = File.LastEditedBy.Initials
                    End If
                Case GartaniaBuiltInField.ProjectCreatedBy_ACCOUNT
                    If File.CreatedBy IsNot Nothing Then
                        returnValue = File.CreatedBy.Account
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_DOMAIN
                    If File.CreatedBy IsNot Nothing Then
                        returnValue = File.CreatedBy.Domain
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_NAME
                    If File.CreatedBy IsNot Nothing Then
                        returnValue = File.CreatedBy.FirstName
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_LASTNAME
                    If File.CreatedBy IsNot Nothing Then
                        returnValue = File.CreatedBy.LastName
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_DESCRIPTION
                    If File.CreatedBy IsNot Nothing Then
                        returnValue = File.CreatedBy.Description
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_OFFICE
                    If File.CreatedBy IsNot Nothing Then
                        returnValue = File.CreatedBy.Office
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_TITLE
                    If File.CreatedBy IsNot Nothing Then
                        returnValue = File.CreatedBy.Title
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_DEPARTMENT
                    If File.CreatedBy IsNot Nothing Then
                        returnValue = File.CreatedBy.Department
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_COMPANY
                    If File.CreatedBy IsNot Nothing Then
                        returnValue = File.CreatedBy.Company
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_DISPLAYNAME
                    LastExtractedDisplayNameUserId = 0
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing Then
                        LastExtractedDisplayNameUserId = File.CreatedBy.Manager.UserId
                        returnValue = File.CreatedBy.Manager.DisplayName
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_EMAIL
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing AndAlso File.CreatedBy.Manager.PrimaryEmailAddress IsNot Nothing Then
                        returnValue = File.CreatedBy.Manager.PrimaryEmailAddress.Address
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_PHONE
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing AndAlso File.CreatedBy.Manager.PrimaryPhoneNumber IsNot Nothing Then
                        returnValue = File.CreatedBy.Manager.PrimaryPhoneNumber.PhoneNumber
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_STREET
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing AndAlso File.CreatedBy.Manager.PrimaryAddress IsNot Nothing Then
                        returnValue = File.CreatedBy.Manager.PrimaryAddress.Street
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_ZIPCODE
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing AndAlso File.CreatedBy.Manager.PrimaryAddress IsNot Nothing Then
                        returnValue = File.CreatedBy.Manager.PrimaryAddress.ZipCode
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_CITY
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing AndAlso File.CreatedBy.Manager.PrimaryAddress IsNot Nothing Then
                        returnValue = File.CreatedBy.Manager.PrimaryAddress.City
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_REGION
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing AndAlso File.CreatedBy.Manager.PrimaryAddress IsNot Nothing Then
                        returnValue = File.CreatedBy.Manager.PrimaryAddress.Region
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_COUNTRY
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing AndAlso File.CreatedBy.Manager.PrimaryAddress IsNot Nothing Then
                        returnValue = File.CreatedBy.Manager.PrimaryAddress.Country
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_ABBREVIATION
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing Then
                        returnValue = File.CreatedBy.Manager.Initials
                    End If
                Case GartaniaBuiltInField.ProjectLastEditedBy_MANAGER_ABBREVIATION
                    If File.LastEditedBy IsNot Nothing AndAlso File.LastEditedBy.Manager IsNot Nothing Then
                        returnValue = File.LastEditedBy.Manager.Initials
                    End If
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_ACCOUNT
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing Then
                        returnValue = File.CreatedBy.Manager.Account
                    End If
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_DOMAIN
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing Then
                        returnValue = File.CreatedBy.Manager.Domain
                    End If
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_NAME
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing Then
                        returnValue = File.CreatedBy.Manager.FirstName
                    End If
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_LASTNAME
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing Then
                        returnValue = File.CreatedBy.Manager.LastName
                    End If
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_DESCRIPTION
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing Then
                        returnValue = File.CreatedBy.Manager.Description
                    End If
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_OFFICE
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing Then
                        returnValue = File.CreatedBy.Manager.Office
                    End If
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_TITLE
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing Then
                        returnValue = File.CreatedBy.Manager.Title
                    End If
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_DEPARTMENT
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing Then
                        returnValue = File.CreatedBy.Manager.Department
                    End If
                Case GartaniaBuiltInField.ProjectCreatedBy_MANAGER_COMPANY
                    If File.CreatedBy IsNot Nothing AndAlso File.CreatedBy.Manager IsNot Nothing Then
                        returnValue = File.CreatedBy.Manager.Company
                    End If


                    Exit Select
                Case GartaniaBuiltInField.ProjectLastEditedDate
                    returnValue = GetBuiltInDate(File.LastEdited, BuiltInField.ProjectLastEditedDate)
                Case GartaniaBuiltInField.ProjectLastEditedBy_DISPLAYNAME
                    LastExtractedDisplayNameUserId = 0
                    If File.LastEditedBy IsNot Nothing Then
                        LastExtractedDisplayNameUserId = File.LastEditedBy.UserId
                        If ShowDisplayValue Then
                            returnValue = File.LastEditedBy.DisplayName
                        Else
                            ' In raw mode the id is converted implicitly to its text.
                            returnValue = File.LastEditedBy.UserId
                        End If
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectLastEditedBy_EMAIL
                    If File.LastEditedBy IsNot Nothing AndAlso File.LastEditedBy.PrimaryEmailAddress IsNot Nothing Then
                        returnValue = File.LastEditedBy.PrimaryEmailAddress.Address
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectLastEditedBy_PHONE
                    If File.LastEditedBy IsNot Nothing AndAlso File.LastEditedBy.PrimaryPhoneNumber IsNot Nothing Then
                        returnValue = File.LastEditedBy.PrimaryPhoneNumber.PhoneNumber
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectLastEditedBy_ADDRESSDISPLAY
                    If File.LastEditedBy IsNot Nothing AndAlso File.LastEditedBy.PrimaryAddress IsNot Nothing Then
                        returnValue = File.LastEditedBy.PrimaryAddress.AddressDisplay
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectCreatedTime
                    returnValue = AddLocalOffsetHours(File.Created).ToShortTimeString
                    Exit Select
                Case GartaniaBuiltInField.ProjectLastEditedTime
                    returnValue = AddLocalOffsetHours(File.LastEdited).ToShortTimeString
                    Exit Select
                Case GartaniaBuiltInField.ProjectPath

                    ' Each path element is followed by " \ ", so "Root" and "Sales" give "Root \
                    ' Sales \ " with the separator at the end. An empty path gives Nothing.
                    For Each pathElement In File.Path
                        returnValue += pathElement.Name + " \ "
                    Next
                    Exit Select
                Case GartaniaBuiltInField.ProjectSummary
                    returnValue = File.Summary
                    Exit Select
                Case GartaniaBuiltInField.ProjectType
                    If File.FileType IsNot Nothing Then
                        If ShowDisplayValue Then
                            returnValue = File.FileType.Name
                        Else
                            returnValue = File.FileType.FileTypeId
                        End If
                    End If
                    Exit Select
                Case GartaniaBuiltInField.ProjectDocumentCount
                    returnValue = File.DocumentCount.ToString()
                Case GartaniaBuiltInField.ProjectRelationEntity
                    returnValue = ""
                Case GartaniaBuiltInField.ProjectStatus
                    If ShowDisplayValue Then
                        ' Display mode loads the status by id on each call and returns its name,
                        ' or Nothing when no status loads. Raw mode gives the stored status value.
                        Dim status As FileStatus = FileStatus.LoadById(Provider, File.Status)


                        If status IsNot Nothing Then
                            returnValue = status.Status
                        End If
                    Else
                        returnValue = File.Status
                    End If
                    Exit Select
            End Select


            Return returnValue


        End Function
        ''' <summary>
        ''' Handles enum values that fall outside every range in GetSystemFieldValue. The document
        ''' is used when set, else the file, else "". Any other enum value gives Nothing.
        ''' </summary>
        Private Function GetSpecialSystemFieldValue(enumItem As GartaniaBuiltInField) As String
            Dim returnValue As String
            Select Case enumItem
                Case GartaniaBuiltInField.AutomaticDiscardingCodeId
                    If Document IsNot Nothing Then
                        returnValue = Document.AutomaticDiscardingCodeId.ToString
                    Else
                        If File IsNot Nothing Then
                            returnValue = File.AutomaticDiscardingCodeId.ToString
                        Else
                            returnValue = String.Empty
                        End If
                    End If
                Case GartaniaBuiltInField.ArchivingAction
                    If Document IsNot Nothing Then
                        ' The stored integer is cast to ArchivingActions and turned into text
                        ' through EnumValueToLabel.
                        returnValue = EnumValueToLabel.EnumValueToString(CType(Document.ArchivingAction, ArchivingActions))
                    Else
                        If File IsNot Nothing Then
                            returnValue = EnumValueToLabel.EnumValueToString(CType(File.ArchivingAction, ArchivingActions))
                        Else
                            returnValue = String.Empty
                        End If
                    End If
            End Select
            Return returnValue
        End Function
        ''' <summary>
        ''' Reads document built-in fields from Document; cases that find nothing, and values with
        ''' no case, return Nothing. With a cache, the document's store and type are replaced by the
        ''' cached objects on every call, which changes the Document object itself.
        ''' </summary>
        Protected Overridable Function GetDocumentSystemFieldValue(enumItem As GartaniaBuiltInField) As String
            If FieldExtractorCache IsNot Nothing Then
                Document.DocumentStore = FieldExtractorCache.GetDocumentStore(Document.DocumentStoreId)
                Document.DocumentType = FieldExtractorCache.GetDocumentType(Document.DocumentTypeId)
            End If

            Dim returnValue As String = Nothing
            Dim journalTerm As String
            Select Case enumItem
                Case GartaniaBuiltInField.DocumentTitle
                    returnValue = Document.Title

                Case GartaniaBuiltInField.DocumentAteshievingHasAttachment
                    ' Always returns the yes or no label text, whatever ShowDisplayValue or
                    ' ShowLabelPlaceholder say.
                    returnValue = If(Document.HasAttachment, Label.GetLabel("@general_yes"), Label.GetLabel("@general_no"))

                Case GartaniaBuiltInField.DocumentDescription
                    returnValue = Document.Description

                Case GartaniaBuiltInField.DocumentNumber
                    returnValue = Document.Number

                Case GartaniaBuiltInField.DocumentLocation
                    If Document.DocumentStore IsNot Nothing Then
                        returnValue = Document.DocumentStore.Name
                    End If

                Case GartaniaBuiltInField.DocumentType
                    If Document.DocumentType IsNot Nothing Then
                        If ShowDisplayValue Then
                            returnValue = Document.DocumentType.Name
                        Else
                            ' Raw mode gives the type id as text through implicit conversion.
                            returnValue = Document.DocumentType.DocumentTypeId
                        End If
                    End If
                Case GartaniaBuiltInField.DocumentTemplate
                    If Document.Template IsNot Nothing Then
                        If ShowDisplayValue Then
                            returnValue = Document.Template.Name
                        Else
                            returnValue = Document.Template.Id

                        End If
                    End If
                Case GartaniaBuiltInField.DocumentCreatedDate
                    returnValue = GetBuiltInDate(Document.Created, BuiltInField.DocumentCreatedDate)
                Case GartaniaBuiltInField.DocumentCheckOutDate
                    returnValue = GetBuiltInDate(Document.CheckOutDate, BuiltInField.DocumentCheckOutDate)
                Case GartaniaBuiltInField.DocumentDateTaken
                    ' DateTaken is nullable. When it has no value, the result is "" in both modes
                    ' rather than going through SkipMinDates.
                    If Document.DateTaken IsNot Nothing Then
                        returnValue = GetBuiltInDate(Document.DateTaken.Value, BuiltInField.DocumentDateTaken)
                    Else
                        returnValue = String.Empty
                    End If
                Case GartaniaBuiltInField.DocumentLastEditedDate
                    returnValue = GetBuiltInDate(Document.LastEdited, BuiltInField.DocumentLastEditedDate)
                Case GartaniaBuiltInField.DocumentCreatedTime
                    ' These time-only and date-only fields use the thread culture's short formats
                    ' and ignore SkipMinDates and the designer pattern.
                    returnValue = AddLocalOffsetHours(Document.Created).ToShortTimeString
                Case GartaniaBuiltInField.DocumentLastEditedTime
                    returnValue = AddLocalOffsetHours(Document.LastEdited).ToShortTimeString
                Case GartaniaBuiltInField.DocumentCreatedOnlyDate
                    returnValue = AddLocalOffsetHours(Document.Created).ToShortDateString

                Case GartaniaBuiltInField.DocumentLastEditedOnlyDate
                    returnValue = AddLocalOffsetHours(Document.LastEdited).ToShortDateString
                Case GartaniaBuiltInField.DocumentJournal
                    ' Display mode joins the display names with ", " and then trims, so "A, B, "
                    ' becomes "A, B," and then "A, B". Raw mode gives only the first item's id. No
                    ' items gives "".
                    If Document.JournalItems IsNot Nothing AndAlso Document.JournalItems.Count > 0 Then
                        If ShowDisplayValue Then
                            journalTerm = ""
                            For Each taxonomyItem As Item In Document.JournalItems
                                journalTerm = journalTerm & taxonomyItem.DisplayName & ", "
                            Next
                            returnValue = journalTerm.Trim.TrimEnd(CType(",", Char))
                        Else

                            returnValue = Document.JournalItems.Item(0).Id.ToString
                        End If

                    Else
                        returnValue = String.Empty
                    End If
                Case GartaniaBuiltInField.DocumentPath
                    Dim path As String
                    ' Built like the folder path: each element is followed by " \ ", and an empty
                    ' path gives Nothing.
                    For Each pathElement In Document.Path
                        path += pathElement.Name + " \ "
                    Next
                    returnValue = path
                Case GartaniaBuiltInField.DocumentVersion
                    ' Documents of type File have no version text; all others give LatestVersion
                    ' as text.
                    If Document.Type = Enums.DocumentType.File Then
                        returnValue = ""
                    Else
                        returnValue = Document.LatestVersion.ToString()

                    End If
                Case GartaniaBuiltInField.DocumentMajorVersion
                    If Document.Type = Enums.DocumentType.File Then
                        returnValue = ""
                    Else
                        ' The major number with ".0" appended, so major version 3 gives "3.0".
                        returnValue = Document.LatestVersion.MajorVersion.ToString() & ".0"
                    End If
                Case GartaniaBuiltInField.DocumentTypeName
                    If Document.DocumentType IsNot Nothing Then
                        returnValue = Document.DocumentType.Name
                    End If
                Case GartaniaBuiltInField.DocumentSummary
                    returnValue = TextHelper.RemoveTroublesomeCharacters(Document.Summary)
                Case GartaniaBuiltInField.DocumentStatus
                    Try
                        If ShowDisplayValue Then


                            ' The status comes from the cache when there is one, and is otherwise
                            ' loaded through Provider. A status that does not resolve leaves
                            ' Nothing via Exit Select, and any exception gives "".
                            Dim status As DocumentStatus =
                                    If(FieldExtractorCache Is Nothing,
                                       DocumentStatus.LoadById(Provider, Document.Status),
                                       FieldExtractorCache.GetDocumentStatus(Document.Status))
                            If status Is Nothing Then
                                Exit Select
                            End If
                            returnValue = status.Status

                        Else
                            returnValue = Document.Status
                        End If
                    Catch ex As Exception
                        returnValue = String.Empty
                    End Try
                Case GartaniaBuiltInField.DocumentAttachmentCount
                    returnValue = Document.AttachmentCount.ToString()
                Case GartaniaBuiltInField.DocumentDescriptionAndSummary
                    ' In VB a Nothing string compares equal to "", so a Nothing description also
                    ' falls back to the summary.
                    If Document.Description <> String.Empty AndAlso Document.Description <> "" Then
                        returnValue = TextHelper.RemoveTroublesomeCharacters(Document.Description)
                    Else
                        returnValue = TextHelper.RemoveTroublesomeCharacters(Document.Summary)
                    End If
                Case GartaniaBuiltInField.DocumentPublishedDate
                    returnValue = GetBuiltInDate(Document.Published, BuiltInField.DocumentPublishedDate)

                Case GartaniaBuiltInField.DocumentCreatedById
                    ' The user id here comes from the document's CreatedBy id, so it is recorded
                    ' even in raw mode. The value is the stored display name or the id.
                    LastExtractedDisplayNameUserId = Document.CreatedBy
                    If ShowDisplayValue Then
                        returnValue = Document.CreatedBy_DisplayName
                    Else
                        returnValue = Document.CreatedBy
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy
                    ' Always the creator's display name, in both modes, taken from the loaded user
                    ' object.
                    LastExtractedDisplayNameUserId = 0
                    If Document.CreatedByUser IsNot Nothing Then
                        LastExtractedDisplayNameUserId = Document.CreatedByUser.UserId
                        returnValue = Document.CreatedByUser.DisplayName
                    End If

                Case GartaniaBuiltInField.DocumentCreatedBy_EMAIL
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.PrimaryEmailAddress IsNot Nothing Then
                        returnValue = Document.CreatedByUser.PrimaryEmailAddress.Address
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_PHONE
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.PrimaryPhoneNumber IsNot Nothing Then
                        returnValue = Document.CreatedByUser.PrimaryPhoneNumber.PhoneNumber
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_STREET
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.PrimaryAddress IsNot Nothing Then
                        returnValue = Document.CreatedByUser.PrimaryAddress.Street
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_ZIPCODE
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.PrimaryAddress IsNot Nothing Then
                        returnValue = Document.CreatedByUser.PrimaryAddress.ZipCode
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_CITY
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.PrimaryAddress IsNot Nothing Then
                        returnValue = Document.CreatedByUser.PrimaryAddress.City
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_REGION
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.PrimaryAddress IsNot Nothing Then
                        returnValue = Document.CreatedByUser.PrimaryAddress.Region
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_COUNTRY
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.PrimaryAddress IsNot Nothing Then
                        returnValue = Document.CreatedByUser.PrimaryAddress.Country
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_ABBREVIATION
                    If Document.CreatedByUser IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Initials
                    End If
                Case GartaniaBuiltInField.DocumentLastEditedBy_ABBREVIATION
                    If Document.LastEditedByUser IsNot Nothing Then
                        returnValue = Document.LastEditedByUser.Initials
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_ACCOUNT
                    If Document.CreatedByUser IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Account
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_DOMAIN
                    If Document.CreatedByUser IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Domain
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_NAME
                    If Document.CreatedByUser IsNot Nothing Then
                        returnValue = Document.CreatedByUser.FirstName
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_LASTNAME
                    If Document.CreatedByUser IsNot Nothing Then
                        returnValue = Document.CreatedByUser.LastName
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_DESCRIPTION
                    If Document.CreatedByUser IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Description
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_OFFICE
                    If Document.CreatedByUser IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Office
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_TITLE
                    If Document.CreatedByUser IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Title
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_DEPARTMENT
                    If Document.CreatedByUser IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Department
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_COMPANY
                    If Document.CreatedByUser IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Company
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_ADDRESSDISPLAY
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.PrimaryAddress IsNot Nothing Then
                        returnValue = Document.CreatedByUser.PrimaryAddress.AddressDisplay
                    End If
                ' Unlike the other display-name cases, this one leaves
                ' LastExtractedDisplayNameUserId untouched.
                Case GartaniaBuiltInField.DocumentCreatedByManagerDisplayName
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.DisplayName
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_MANAGER_EMAIL
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing AndAlso Document.CreatedByUser.Manager.PrimaryEmailAddress IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.PrimaryEmailAddress.Address
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_MANAGER_PHONE
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing AndAlso Document.CreatedByUser.Manager.PrimaryPhoneNumber IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.PrimaryPhoneNumber.PhoneNumber
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_MANAGER_STREET
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing AndAlso Document.CreatedByUser.Manager.PrimaryAddress IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.PrimaryAddress.Street
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_MANAGER_ZIPCODE
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing AndAlso Document.CreatedByUser.Manager.PrimaryAddress IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.PrimaryAddress.ZipCode
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_MANAGER_CITY
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing AndAlso Document.CreatedByUser.Manager.PrimaryAddress IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.PrimaryAddress.City
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_MANAGER_REGION
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing AndAlso Document.CreatedByUser.Manager.PrimaryAddress IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.PrimaryAddress.Region
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_MANAGER_COUNTRY
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing AndAlso Document.CreatedByUser.Manager.PrimaryAddress IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.PrimaryAddress.Country
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_MANAGER_ABBREVIATION
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.Initials
                    End If
                Case GartaniaBuiltInField.DocumentLastEditedBy_MANAGER_ABBREVIATION
                    If Document.LastEditedByUser IsNot Nothing AndAlso Document.LastEditedByUser.Manager IsNot Nothing Then
                        returnValue = Document.LastEditedByUser.Manager.Initials
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_MANAGER_ACCOUNT
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.Account
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_MANAGER_DOMAIN
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.Domain
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_MANAGER_NAME
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.FirstName
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_MANAGER_LASTNAME
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.LastName
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_MANAGER_DESCRIPTION
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.Description
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_MANAGER_OFFICE
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.Office
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_MANAGER_TITLE
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.Title
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_MANAGER_DEPARTMENT
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.Department
                    End If
                Case GartaniaBuiltInField.DocumentCreatedBy_MANAGER_COMPANY
                    If Document.CreatedByUser IsNot Nothing AndAlso Document.CreatedByUser.Manager IsNot Nothing Then
                        returnValue = Document.CreatedByUser.Manager.Company
                    End If
                Case GartaniaBuiltInField.DocumentLastEditedById
                    LastExtractedDisplayNameUserId = Document.LastEditedBy
                    If ShowDisplayValue Then
                        returnValue = Document.LastEditedBy_DisplayName
                    Else
                        returnValue = Document.LastEditedBy
                    End If

                Case GartaniaBuiltInField.DocumentLastEditedBy_EMAIL
                    If Document.LastEditedByUser IsNot Nothing AndAlso Document.LastEditedByUser.PrimaryEmailAddress IsNot Nothing Then
                        returnValue = Document.LastEditedByUser.PrimaryEmailAddress.Address
                    End If
                Case GartaniaBuiltInField.DocumentLastEditedBy_PHONE
                    If Document.LastEditedByUser IsNot Nothing AndAlso Document.LastEditedByUser.PrimaryPhoneNumber IsNot Nothing Then
                        returnValue = Document.LastEditedByUser.PrimaryPhoneNumber.PhoneNumber
                    End If
                Case GartaniaBuiltInField.DocumentLastEditedBy_ADDRESSDISPLAY
                    If Document.LastEditedByUser IsNot Nothing AndAlso Document.LastEditedByUser.PrimaryAddress IsNot Nothing Then
                        returnValue = Document.LastEditedByUser.PrimaryAddress.AddressDisplay
                    End If
                Case GartaniaBuiltInField.DocumentPublishedById
                    LastExtractedDisplayNameUserId = Document.PublishedBy
                    If ShowDisplayValue Then
                        returnValue = Document.PublishedBy_DisplayName
                    Else
                        returnValue = Document.PublishedBy
                    End If
                Case GartaniaBuiltInField.DocumentPublishedBy_ADDRESSDISPLAY
                    If Document.PublishedByUser IsNot Nothing AndAlso Document.PublishedByUser.PrimaryAddress IsNot Nothing Then
                        returnValue = Document.PublishedByUser.PrimaryAddress.AddressDisplay
                    End If
                Case GartaniaBuiltInField.DocumentPublishedBy_EMAIL
                    If Document.PublishedByUser IsNot Nothing AndAlso Document.PublishedByUser.PrimaryEmailAddress IsNot Nothing Then
                        returnValue = Document.PublishedByUser.PrimaryEmailAddress.Address
                    End If
                Case GartaniaBuiltInField.DocumentPublishedBy_PHONE
                    If Document.PublishedByUser IsNot Nothing AndAlso Document.PublishedByUser.PrimaryPhoneNumber IsNot Nothing Then
                        returnValue = Document.PublishedByUser.PrimaryPhoneNumber.PhoneNumber
                    End If
                Case GartaniaBuiltInField.DocumentProjectTitle
                    ' Both folder cases replace Document.File with the cached folder and read
                    ' FieldExtractorCache without checking it, so they need an extractor that was
                    ' built with a cache.
                    Document.File = FieldExtractorCache.GetFile(Document.FileId)
                    If Document.File IsNot Nothing Then
                        returnValue = Document.File.Title
                    End If

                Case GartaniaBuiltInField.DocumentProjectNumber
                    Document.File = FieldExtractorCache.GetFile(Document.FileId)
                    If Document.File IsNot Nothing Then
                        returnValue = Document.File.Number
                    End If

                Case GartaniaBuiltInField.DocumentNearestDisplayNamePattern
                    returnValue = Document.NearestOUName

                ''new values on the designer
                Case GartaniaBuiltInField.DocumentTemplateTitle
                    If Document.Template IsNot Nothing Then
                        returnValue = Document.Template.Title
                    End If

                Case GartaniaBuiltInField.DocumentFileExtension
                    ' Lowercased, so "DOCX" gives "docx".
                    returnValue = Document.Extension.ToLower
                Case GartaniaBuiltInField.DocumentPropertiesModificationDate
                    returnValue = GetBuiltInDate(Document.Properties_LastEdited, BuiltInField.DocumentPropertiesModificationDate)

                Case GartaniaBuiltInField.DocumentFileSizeString
                    returnValue = Document.FileSizeString
                Case GartaniaBuiltInField.DocumentLatestActiveVersion_Description
                    returnValue = Document.LatestActiveVersion_Description
            End Select


            Return returnValue


        End Function
        Private Function GetParentProjectSystemFieldValue(enumItem As GartaniaBuiltInField) As String
            Dim returnValue As String
            Return returnValue
        End Function
        ''' <summary>
        ''' Maps generic contact fields onto the person or company readers according to the
        ''' contact's runtime type. Cases that split on type give "" or Nothing for the other kinds;
        ''' for example, CPR gives "" for a company and CVR gives "" for a person.
        ''' </summary>
        Private Function GetContactSystemFieldValue(enumItem As GartaniaBuiltInField) As String
            Dim returnValue As String
            Select Case enumItem

                Case GartaniaBuiltInField.ContactFirstName
                    If TypeOf Contact Is Person Then
                        returnValue = GetPersonSystemFieldValue(GartaniaBuiltInField.PersonFirstName)
                    Else
                        returnValue = ""
                    End If

                Case GartaniaBuiltInField.ContactLastName
                    If TypeOf Contact Is Person Then
                        returnValue = GetPersonSystemFieldValue(GartaniaBuiltInField.PersonLastName)
                    Else
                        returnValue = ""
                    End If
                Case GartaniaBuiltInField.ContactDisplayName
                    If TypeOf Contact Is Person Then
                        returnValue = GetPersonSystemFieldValue(GartaniaBuiltInField.PersonDisplayNameLimited)
                    Else
                        If TypeOf Contact Is Model.AddressBook.Company Then
                            returnValue = Me.Contact.DisplayName
                        End If
                    End If
                Case GartaniaBuiltInField.ContactCPR
                    If TypeOf Contact Is Person Then
                        returnValue = CType(Contact, Person).CPR
                    ElseIf TypeOf Contact Is Company Then
                        returnValue = String.Empty
                    End If
                Case GartaniaBuiltInField.ContactCompanyCVR
                    If TypeOf Contact Is Person Then
                        returnValue = String.Empty
                    ElseIf TypeOf Contact Is Company Then
                        returnValue = CType(Contact, Company).CVR
                    End If

                Case GartaniaBuiltInField.ContactPosition
                    If TypeOf Contact Is Person Then
                        returnValue = CType(Contact, Person).Position
                    Else
                        returnValue = ""
                    End If

                Case GartaniaBuiltInField.ContactCompanyDisplayName
                    If TypeOf Contact Is Person Then
                        returnValue = CType(Contact, Person).PrimaryCompanyRelationName
                    Else
                        returnValue = ""
                    End If


                Case GartaniaBuiltInField.ContactWebRef
                    If TypeOf Contact Is Person Then
                        returnValue = GetPersonSystemFieldValue(GartaniaBuiltInField.PersonWebPage)
                    Else
                        If TypeOf Contact Is Model.AddressBook.Company Then
                            returnValue = GetCompanySystemFieldValue(GartaniaBuiltInField.CompanyWebPage)
                        End If
                    End If
                ' The address fields give "" rather than Nothing when the contact has no primary
                ' address.
                Case GartaniaBuiltInField.ContactAddressStreet
                    If Contact.PrimaryAddress IsNot Nothing Then
                        returnValue = Contact.PrimaryAddress.Street
                    Else
                        returnValue = ""
                    End If

                Case GartaniaBuiltInField.ContactAddressRegion
                    If Contact.PrimaryAddress IsNot Nothing Then
                        returnValue = Contact.PrimaryAddress.Region
                    Else
                        returnValue = ""
                    End If
                Case GartaniaBuiltInField.ContactAddressZipcode
                    If Contact.PrimaryAddress IsNot Nothing Then
                        returnValue = Contact.PrimaryAddress.ZipCode
                    Else
                        returnValue = ""
                    End If
                Case GartaniaBuiltInField.ContactAddressCity
                    If Contact.PrimaryAddress IsNot Nothing Then
                        returnValue = Contact.PrimaryAddress.City
                    Else
                        returnValue = ""
                    End If

                Case GartaniaBuiltInField.ContactAddressCountry
                    If Contact.PrimaryAddress IsNot Nothing Then
                        returnValue = Contact.PrimaryAddress.Country
                    Else
                        returnValue = ""
                    End If
                Case GartaniaBuiltInField.ContactPhone
                    If TypeOf Contact Is Person Then
                        returnValue = GetPersonSystemFieldValue(GartaniaBuiltInField.PersonMobilePhone)
                    Else
                        If TypeOf Contact Is Model.AddressBook.Company Then
                            returnValue = GetCompanySystemFieldValue(GartaniaBuiltInField.CompanyPhone)
                        End If
                    End If
                Case GartaniaBuiltInField.ContactEmail
                    If TypeOf Contact Is Person Then
                        returnValue = GetPersonSystemFieldValue(GartaniaBuiltInField.PersonEmail)
                    Else
                        If TypeOf Contact Is Model.AddressBook.Company Then
                            returnValue = GetCompanySystemFieldValue(GartaniaBuiltInField.CompanyEmail)
                        End If
                    End If
                Case GartaniaBuiltInField.ContactAccount
                    If TypeOf Contact Is Person Then
                        returnValue = GetPersonSystemFieldValue(GartaniaBuiltInField.PersonAccount)
                    Else
                        If TypeOf Contact Is Model.AddressBook.Company Then
                            returnValue = GetCompanySystemFieldValue(GartaniaBuiltInField.CompanyAccount)
                        End If
                    End If
                Case GartaniaBuiltInField.ContactAddressDisplay
                    If TypeOf Contact Is Person Then
                        returnValue = GetPersonSystemFieldValue(GartaniaBuiltInField.PersonAddressDisplay)
                    Else
                        If TypeOf Contact Is Model.AddressBook.Company Then
                            returnValue = GetCompanySystemFieldValue(GartaniaBuiltInField.CompanyAddressDisplay)
                        End If
                    End If

                Case GartaniaBuiltInField.ContactMobilePhone
                Case GartaniaBuiltInField.ContactSignCapability
                Case GartaniaBuiltInField.ContactIdNumber
                Case GartaniaBuiltInField.ContactIdType
                Case GartaniaBuiltInField.ContactAuthSpeical
                Case GartaniaBuiltInField.ContactAuthTextLong
                Case GartaniaBuiltInField.ContactAuthText

            End Select
            Return returnValue
        End Function
        ''' <summary>
        ''' Reads company built-in fields from Contact without checking its runtime type. A missing
        ''' email, phone or address gives Nothing. Raw mode gives the creator and editor ids as
        ''' text, and the contact type id.
        ''' </summary>
        Private Function GetCompanySystemFieldValue(enumItem As GartaniaBuiltInField) As String
            Dim returnValue As String
            Select Case enumItem
                Case GartaniaBuiltInField.CompanyAccount
                    returnValue = Contact.Account
                Case GartaniaBuiltInField.CompanyAddressDisplay 'limited
                    If Contact.PrimaryAddress IsNot Nothing Then
                        returnValue = Contact.PrimaryAddress.AddressDisplay
                    End If
                Case GartaniaBuiltInField.CompanyContactTypeName
                    If ShowDisplayValue Then
                        returnValue = Contact.ContactType.Description
                    Else
                        returnValue = Contact.ContactTypeId.ToString()

                    End If

                Case GartaniaBuiltInField.CompanyCreatedDate
                    returnValue = GetBuiltInDate(Contact.Created, BuiltInField.ContactCreatedDate)
                Case GartaniaBuiltInField.CompanyCreatedBy
                    If ShowDisplayValue Then
                        returnValue = Contact.CreatedBy_DisplayName
                    Else
                        returnValue = Contact.CreatedBy
                    End If
                Case GartaniaBuiltInField.CompanyEmail
                    If Contact.PrimaryEmailAddress IsNot Nothing Then
                        returnValue = Contact.PrimaryEmailAddress.Address
                    End If
                Case GartaniaBuiltInField.CompanyLastEditedDate
                    returnValue = GetBuiltInDate(Contact.LastEdited, BuiltInField.ContactLastEditedDate)
                Case GartaniaBuiltInField.CompanyLastEditedBy
                    If ShowDisplayValue Then
                        returnValue = Contact.LastEditedBy_DisplayName
                    Else
                        returnValue = Contact.LastEditedBy
                    End If
                Case GartaniaBuiltInField.CompanyDisplayName_LIMITED
                    returnValue = Contact.DisplayName
                Case GartaniaBuiltInField.CompanyPhone
                    If Contact.PrimaryPhoneNumber IsNot Nothing Then
                        returnValue = Contact.PrimaryPhoneNumber.PhoneNumber
                    End If
                Case GartaniaBuiltInField.CompanyWebPage
                    returnValue = Contact.UrlAddress

            End Select
            Return returnValue
        End Function

        ''' <summary>
        ''' The person counterpart of the company reader, and Public so that other code can read a
        ''' person field directly. The name and company-name fields need a Person at runtime and
        ''' give Nothing otherwise.
        ''' </summary>
        Public Function GetPersonSystemFieldValue(enumItem As GartaniaBuiltInField) As String
            Dim returnValue As String
            Select Case enumItem
                Case GartaniaBuiltInField.PersonAccount
                    returnValue = Contact.Account
                Case GartaniaBuiltInField.PersonAddressDisplay 'limited
                    If Contact.PrimaryAddress IsNot Nothing Then
                        returnValue = Contact.PrimaryAddress.AddressDisplay
                    End If
                Case GartaniaBuiltInField.PersonCompanyName
                    If TypeOf Contact Is Person Then
                        returnValue = CType(Contact, Person).CompanyName
                    End If
                Case GartaniaBuiltInField.PersonContactTypeName
                    If ShowDisplayValue Then
                        returnValue = Contact.ContactType.Description
                    Else
                        returnValue = Contact.ContactTypeId.ToString()
                    End If


                Case GartaniaBuiltInField.PersonCreatedDate
                    returnValue = GetBuiltInDate(Contact.Created, BuiltInField.ContactCreatedDate)
                Case GartaniaBuiltInField.PersonCreatedBy
                    If ShowDisplayValue Then
                        returnValue = Contact.CreatedBy_DisplayName
                    Else
                        returnValue = Contact.CreatedBy
                    End If
                Case GartaniaBuiltInField.PersonDisplayNameLimited
                    returnValue = Contact.DisplayName
                Case GartaniaBuiltInField.PersonEmail
                    If Contact.PrimaryEmailAddress IsNot Nothing Then
                        returnValue = Contact.PrimaryEmailAddress.Address
                    End If
                Case GartaniaBuiltInField.PersonFirstName
                    If TypeOf Contact Is Person Then
                        returnValue = CType(Contact, Person).FirstName
                    End If
                Case GartaniaBuiltInField.PersonLastEditedDate
                    returnValue = GetBuiltInDate(Contact.LastEdited, BuiltInField.ContactLastEditedDate)
                Case GartaniaBuiltInField.PersonLastEditedBy
                    If ShowDisplayValue Then
                        returnValue = Contact.LastEditedBy_DisplayName
                    Else
                        returnValue = Contact.LastEditedBy
                    End If

                Case GartaniaBuiltInField.PersonLastName
                    If TypeOf Contact Is Person Then
                        returnValue = CType(Contact, Person).LastName
                    End If
                Case GartaniaBuiltInField.PersonLimitedDisplayName
                    returnValue = Contact.DisplayName

                Case GartaniaBuiltInField.PersonMobilePhone
                    If Contact.PrimaryPhoneNumber IsNot Nothing Then
                        returnValue = Contact.PrimaryPhoneNumber.PhoneNumber
                    End If
                Case GartaniaBuiltInField.PersonWebPage
                    returnValue = Contact.UrlAddress

            End Select
            Return returnValue
        End Function

        ''' <summary>
        ''' Reads task built-in fields. Status and priority give label text in display mode and
        ''' their integers in raw mode. People come out as display names or ids, and dates go
        ''' through GetBuiltInDate.
        ''' </summary>
        Private Function GetTaskSystemFieldValue(enumItem As GartaniaBuiltInField) As String
            Dim returnValue As String
            Select Case enumItem
                Case GartaniaBuiltInField.TaskStatus
                    If ShowDisplayValue Then
                        returnValue = Label.GetLabel(Task.StatusToString, Provider)
                    Else
                        returnValue = Task.StatusInteger
                    End If

                Case GartaniaBuiltInField.TaskCreatedDate
                    returnValue = GetBuiltInDate(Task.Created, BuiltInField.TaskCreatedDate)
                Case GartaniaBuiltInField.TaskCreatedById
                    If ShowDisplayValue Then
                        returnValue = Task.CreatedBy_DisplayName
                    Else
                        returnValue = Task.CreatedById
                    End If

                Case GartaniaBuiltInField.TaskSubject
                    returnValue = Task.Subject
                Case GartaniaBuiltInField.TaskType
                    If ShowDisplayValue Then
                        returnValue = Task.TaskTypeName
                    Else
                        returnValue = Task.TaskTypeId
                    End If
                Case GartaniaBuiltInField.TaskStartingDate
                    returnValue = GetBuiltInDate(Task.StartDate, BuiltInField.TaskStartingDate)
                Case GartaniaBuiltInField.TaskDueDate
                    returnValue = GetBuiltInDate(Task.DueDate, BuiltInField.TaskDueDate)
                Case GartaniaBuiltInField.TaskPriority
                    If ShowDisplayValue Then
                        returnValue = Label.GetLabel(Task.PriorityToString, Provider)
                    Else
                        returnValue = Task.PriorityInteger.ToString()
                    End If

                Case GartaniaBuiltInField.TaskFulfilled
                    ' Boolean.ToString gives "True" or "False" in both modes.
                    returnValue = Task.Fulfilled.ToString()
                Case GartaniaBuiltInField.TaskAssignedTo
                    If ShowDisplayValue Then
                        returnValue = Task.AssignedTo_DisplayName
                    Else
                        returnValue = Task.AssignedToId
                    End If
                Case GartaniaBuiltInField.TaskFinishDate
                    returnValue = GetBuiltInDate(Task.FinishDate, BuiltInField.TaskFinishDate)


                Case GartaniaBuiltInField.TaskTotalWork
                    returnValue = Task.TotalWork.ToString()
                Case GartaniaBuiltInField.TaskActualWork
                    returnValue = Task.ActualWork.ToString()
                Case GartaniaBuiltInField.TaskCompanies
                    returnValue = Task.Companies
                Case GartaniaBuiltInField.TaskKilometers
                    returnValue = Task.Kilometers.ToString()
                Case GartaniaBuiltInField.TaskPaymentInformation
                    returnValue = Task.PaymentInformation
                Case GartaniaBuiltInField.TaskConversation
                    ' GetConversationValue has no Task case, so for a task record this gives "".
                    returnValue = GetConversationValue()
                Case GartaniaBuiltInField.TaskLastEditedBy
                    If ShowDisplayValue Then
                        returnValue = Task.LastEditedBy_Name
                    Else
                        returnValue = Task.LastEditedById
                    End If

            End Select
            Return returnValue
        End Function
        ''' <summary>
        ''' Reads workflow form fields: dates go through GetBuiltInDate, and people come out as
        ''' display names or ids depending on the mode.
        ''' </summary>
        Private Function GetWfFormSystemFieldValue(enumItem As GartaniaBuiltInField) As String
            Dim returnValue As String
            Select Case enumItem

                Case GartaniaBuiltInField.WfFormCreatedDate
                    returnValue = GetBuiltInDate(WFForm.Created, BuiltInField.FormCreatedDate)
                Case GartaniaBuiltInField.WfFormCreatedBy
                    If ShowDisplayValue Then
                        returnValue = WFForm.CreatedBy_DisplayName
                    Else
                        returnValue = WFForm.CreatedBy
                    End If
                Case GartaniaBuiltInField.WfFormId
                    returnValue = WFForm.FormId.ToString()
                Case GartaniaBuiltInField.WfFormLastEditedDate
                    returnValue = GetBuiltInDate(WFForm.LastEdited, BuiltInField.FormLastEditedDate)
                Case GartaniaBuiltInField.WfFormLastEditedBy
                    If ShowDisplayValue Then
                        returnValue = WFForm.LastEditedBy_DisplayName
                    Else
                        returnValue = WFForm.LastEditedBy
                    End If
                Case GartaniaBuiltInField.WfFormName
                    returnValue = WFForm.Name
            End Select
            Return returnValue
        End Function

        ''' <summary>
        ''' Reads user built-in fields from User. UserAccount gives User.UserName and records the
        ''' user id, while UserName gives User.Account. A missing address, phone or email gives
        ''' Nothing. Derived classes may override it.
        ''' </summary>
        Protected Overridable Function GetUserSystemFieldValue(enumItem As GartaniaBuiltInField) As String

            Dim returnValue As String
            Select Case enumItem
                Case GartaniaBuiltInField.UserLastName
                    returnValue = User.LastName
                Case GartaniaBuiltInField.UserAccount
                    LastExtractedDisplayNameUserId = User.UserId
                    returnValue = User.UserName
                Case GartaniaBuiltInField.UserWebPage
                    If Not String.IsNullOrEmpty(User.WebPage) Then
                        Dim webPage As String = User.WebPage.ToLower
                        If webPage = "" OrElse webPage.StartsWith("http://") OrElse webPage.StartsWith("https://") Then
                            returnValue = User.WebPage
                        Else
                            returnValue = "http://" & User.WebPage
                        End If
                    Else
                        returnValue = ""
                    End If

                Case GartaniaBuiltInField.UserStreet
                    If User.PrimaryAddress IsNot Nothing Then
                        returnValue = User.PrimaryAddress.Street
                    End If
                Case GartaniaBuiltInField.UserRegion
                    If User.PrimaryAddress IsNot Nothing Then
                        returnValue = User.PrimaryAddress.Region
                    End If
                Case GartaniaBuiltInField.UserZipCode
                    If User.PrimaryAddress IsNot Nothing Then
                        returnValue = User.PrimaryAddress.ZipCode
                    End If
                Case GartaniaBuiltInField.UserCity
                    If User.PrimaryAddress IsNot Nothing Then
                        returnValue = User.PrimaryAddress.City
                    End If
                Case GartaniaBuiltInField.UserCountry
                    If User.PrimaryAddress IsNot Nothing Then
                        returnValue = User.PrimaryAddress.Country
                    End If
                Case GartaniaBuiltInField.UserAddressDisplay
                    If User.PrimaryAddress IsNot Nothing Then
                        returnValue = User.PrimaryAddress.AddressDisplay
                    End If
                Case GartaniaBuiltInField.UserPhone
                    If User.PrimaryPhoneNumber IsNot Nothing Then
                        returnValue = User.PrimaryPhoneNumber.PhoneNumber
                    End If
                Case GartaniaBuiltInField.UserEmail
                    If User.PrimaryEmailAddress IsNot Nothing Then
                        returnValue = User.PrimaryEmailAddress.Address
                    End If
                Case GartaniaBuiltInField.UserOffice
                    returnValue = User.Office
                Case GartaniaBuiltInField.UserAbbreviation
                    returnValue = User.Initials
                Case GartaniaBuiltInField.UserDescription
                    returnValue = User.Description
                Case GartaniaBuiltInField.UserTitle
                    returnValue = User.Title
                Case GartaniaBuiltInField.UserDepartment
                    returnValue = User.Department
                Case GartaniaBuiltInField.UserCompany
                    returnValue = User.Company
                Case GartaniaBuiltInField.UserName
                    returnValue = User.Account
                Case GartaniaBuiltInField.UserDomain
                    returnValue = User.Domain
                Case GartaniaBuiltInField.UserFirstName
                    returnValue = User.FirstName
            End Select
            Return returnValue
        End Function
        Private Function GetGeneralSystemFieldValue(enumItem As GartaniaBuiltInField) As String
            Dim returnValue As String
            Select Case enumItem
            End Select
            Return returnValue
        End Function

        ''' <summary>
        ''' Explorer view columns, read from the document when set and otherwise from the file. With
        ''' neither, the title, description and editor name cases give Nothing.
        ''' </summary>
        Private Function GetExplorerViewSystemFieldValue(enumItem As GartaniaBuiltInField) As String
            Dim returnValue As String
            Select Case enumItem
                Case GartaniaBuiltInField.ExplorerViewTitle
                    If Document IsNot Nothing Then
                        returnValue = Document.Title
                    Else
                        If File IsNot Nothing Then
                            returnValue = File.Title
                        End If
                    End If

                Case GartaniaBuiltInField.ExplorerViewDescription
                    If Document IsNot Nothing Then
                        returnValue = Document.Description
                    Else
                        If File IsNot Nothing Then
                            returnValue = File.Description
                        End If
                    End If

                Case GartaniaBuiltInField.ExplorerViewCreatedBy
                    If Document IsNot Nothing Then
                        returnValue = Document.CreatedBy_DisplayName
                    Else
                        If File IsNot Nothing Then
                            returnValue = File.CreatedBy_DisplayName
                        End If
                    End If
                Case GartaniaBuiltInField.ExplorerViewLastEditedBy
                    If Document IsNot Nothing Then
                        returnValue = Document.LastEditedBy_DisplayName
                    Else
                        If File IsNot Nothing Then
                            returnValue = File.LastEditedBy_DisplayName
                        End If
                    End If

                Case GartaniaBuiltInField.ExplorerViewPublishedBy
                    If Document IsNot Nothing Then
                        returnValue = Document.PublishedBy_DisplayName
                    Else
                        returnValue = String.Empty
                    End If

                Case GartaniaBuiltInField.ExplorerViewEditedBy
                    If Document IsNot Nothing Then
                        ' The fallback text "Unknown user" is handed to the loader for use with an
                        ' unknown id.
                        returnValue = UserInformation.LoadById(Provider, Document.CheckOutToId, "Unknown user").DisplayName
                    Else
                        returnValue = String.Empty
                    End If

                ' Lists each part as "name (type)", separated by ", ", and then trims separators
                ' from both ends, so "Alpha (Person), Beta (Company), " becomes "Alpha (Person),
                ' Beta (Company)". When Parts is Nothing, as for a user record, the result stays
                ' Nothing.
                Case GartaniaBuiltInField.ExplorerViewParts
                    If Parts IsNot Nothing Then
                        Dim returnString As String = String.Empty
                        Dim typeName = String.Empty
                        For Each partItem In Parts
                            If partItem.PartTableId = Enums.TableId.Company Then
                                typeName = Label.GetLabel("@AddressBook_Company")
                            ElseIf partItem.PartTableId = Enums.TableId.Person Then
                                typeName = Label.GetLabel("@General_Person")
                            ElseIf partItem.PartTableId = Enums.TableId.User Then
                                typeName = Label.GetLabel("@General_User")
                            ElseIf partItem.PartTableId = Enums.TableId.Group Then
                                typeName = Label.GetLabel("@general_group")
                            End If
                            returnString = returnString & partItem.DisplayName & " (" & typeName & "), "
                        Next
                        returnValue = returnString.Trim(", ".ToCharArray)
                    End If


            End Select
            Return returnValue
        End Function

        ''' <summary>
        ''' Returns the XML of the record's conversation items for the document, file and contact
        ''' tables. For other tables, or when the list is Nothing, it returns "".
        ''' </summary>
        Private Function GetConversationValue() As String
            Dim returnValue As String
            Dim emptySb = New StringBuilder
            Dim ConversationItems As GartaNiaObjectList(Of Model.ConversationV2.Conversation)
            If Me.TableId = TableId.Document Then
                ConversationItems = Me.Document.ConversationItems
            End If
            If Me.TableId = TableId.File Then
                ConversationItems = Me.File.ConversationItems
            End If
            If Me.TableId = TableId.Person OrElse Me.TableId = TableId.Company OrElse Me.TableId = TableId.Contact Then
                ConversationItems = Me.Contact.ConversationItems
            End If
            If ConversationItems IsNot Nothing Then
                Return ConversationItems.ToXmlString
            End If

            returnValue = emptySb.ToString
            Return returnValue

        End Function
        ''' <summary>
        ''' Routes a built-in field to the reader for the range it falls in. Range bounds include
        ''' the markers, and the first matching Case wins, so a value covered by two ranges goes to
        ''' the earlier one. Values outside all ranges go to GetSpecialSystemFieldValue. Derived
        ''' classes may override it.
        ''' </summary>
        Public Overridable Function GetSystemFieldValue(enumItem As GartaniaBuiltInField) As String
            Dim returnValue = String.Empty
            Select Case enumItem


                Case GartaniaBuiltInField.StartFolder To GartaniaBuiltInField.EndFolder
                    Return GetProjectSystemFieldValue(enumItem)
                Case GartaniaBuiltInField.StartDocument To GartaniaBuiltInField.EndDocument
                    Return GetDocumentSystemFieldValue(enumItem)
                Case GartaniaBuiltInField.StartParentFolder To GartaniaBuiltInField.EndParentFolder
                    Return GetParentProjectSystemFieldValue(enumItem)
                Case GartaniaBuiltInField.StartCompany To GartaniaBuiltInField.EndCompany
                    Return GetCompanySystemFieldValue(enumItem)
                Case GartaniaBuiltInField.StartPerson To GartaniaBuiltInField.EndPerson
                    Return GetPersonSystemFieldValue(enumItem)
                Case GartaniaBuiltInField.StartContact To GartaniaBuiltInField.EndContact
                    Return GetContactSystemFieldValue(enumItem)
                Case GartaniaBuiltInField.StartTask To GartaniaBuiltInField.EndTask
                    Return GetTaskSystemFieldValue(enumItem)
                Case GartaniaBuiltInField.StartWfForm To GartaniaBuiltInField.EndWfForm
                    Return GetWfFormSystemFieldValue(enumItem)
                Case GartaniaBuiltInField.StartSystem To GartaniaBuiltInField.EndSystem
                    Return GetGeneralSystemFieldValue(enumItem)
                Case GartaniaBuiltInField.StartSystemUser To GartaniaBuiltInField.EndSystemUser
                    Return GetUserSystemFieldValue(enumItem)
                Case GartaniaBuiltInField.StartExplorerView To GartaniaBuiltInField.EndExplorerView
                    Return GetExplorerViewSystemFieldValue(enumItem)
                Case Else
                    returnValue = GetSpecialSystemFieldValue(enumItem)
            End Select


            Return returnValue
        End Function

        ''' <summary>
        ''' Set by GetGartaniaFields: the folder of a document or workflow form, or the primary
        ''' company of a person.
        ''' </summary>
        Public Property ParentRecordId As Integer
        ''' <summary>
        ''' Keeps its default value until GetGartaniaFields sets it; GetParentObjectPrefix reads it.
        ''' </summary>
        Public Property ParentTableId As TableId


        ''' <summary>
        ''' Set by constructors from the record's type or form. GetFormulaFieldsValues returns
        ''' Nothing while it is 0.
        ''' </summary>
        Public Property DesignId As Integer


        ''' <summary>
        ''' The key prefix for the parent record: "file_" for a folder parent and "company_" for a
        ''' company. It is empty for other parents and before GetGartaniaFields has run.
        ''' </summary>
        Public Function GetParentObjectPrefix() As String
            Dim returnValue As String = ""
            Select Case ParentTableId
                Case TableId.File
                    returnValue = "file_"
                Case TableId.Company
                    returnValue = "company_"
                Case Else
                    returnValue = ""

            End Select
            Return returnValue

        End Function

    End Class
End Namespace
