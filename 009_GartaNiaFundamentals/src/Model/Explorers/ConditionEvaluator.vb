' Decides whether a textual condition holds for one document, file or contact (company or person).
' It gathers that object's field values into a dictionary keyed by bracketed lowercase names, then
' runs a small hand-written expression evaluator over the condition text. A caller builds an
' instance through a Create overload, may retarget it with UpdateConditionEvaluatorObjectInfo, and
' calls CheckCondition. CheckCondition collects custom fields, then built-in system fields, then
' caller-supplied dirty values; EvalCondition rewrites two-character operators to single
' characters, and EvaluateExpression recursively splits the text at its loosest operator. Field
' text is read through a lazily built FieldExtractor and converted to Integer, Double, Boolean,
' Date or String, so the comparison helpers can compare typed values against literal text. The
' custom field list and the user group list are Shared across all instances, while the value table
' used during one evaluation lives on the instance.
Imports GartaNia.Fundamentals.Enums.Designer
Imports System.CodeDom.Compiler
Imports System.Text
Imports GartaNia.Fundamentals.Model.Document


Namespace Model.Explorers

    ''' <summary>
    ''' Instances come only from the Create overloads because the constructor is private, and each
    ''' overload fills a different subset of the private state. When none of DocumentId, FileId and
    ''' ContactId is above zero, no system fields are collected, and only custom and dirty values
    ''' reach the evaluator.
    ''' </summary>
    Public Class ConditionEvaluator
        Inherits GartaNiaObject

        Private Property SearchPropertiesDictionary As GartaNiaDictionary(Of String, Object)
        ''' <summary>
        ''' Which of DocumentId, FileId and ContactId is above zero selects the branch in
        ''' ExtractSystemFields and GetCustomFieldValue. They are tested in that order, so a
        ''' document id wins over a file id, and both win over a contact id.
        ''' </summary>
        Private Property DocumentId As Integer
        Private Property FileId As Integer
        Private Property ContactId As Integer
        Private Property ContactTableId As Enums.TableId
        ''' <summary>
        ''' Returns the injected document when a Create or Update call supplied one; otherwise it
        ''' loads the document by DocumentId on first access and caches it. With DocumentId 0 it
        ''' stays Nothing, which is how the document branches in CheckCondition and
        ''' ExtractSystemFields are skipped.
        ''' </summary>
        Public ReadOnly Property Document As Document
            Get
                If _Document Is Nothing AndAlso DocumentId > 0 Then
                    'Document with only properties
                    _Document = GartaNia.Fundamentals.Model.Document.LoadById(Provider, DocumentId, False, False, False, False, False, False, False)
                End If
                Return _Document
            End Get
        End Property

        Private _Document As Document
        ''' <summary>
        ''' Same lazy pattern as Document, keyed on FileId. The document Create and Update calls set
        ''' FileId to 0 and clear the cached file, so this stays Nothing for documents.
        ''' </summary>
        Public ReadOnly Property File As File
            Get
                If _File Is Nothing AndAlso FileId > 0 Then
                    'File with any properties
                    _File = GartaNia.Fundamentals.Model.File.LoadById(Provider, FileId, False, False, True, True, False, False)
                End If
                Return _File
            End Get
        End Property

        Private _File As File
        ''' <summary>
        ''' Lazily loaded by ContactId like Document and File. FieldExtractor reads it to choose its
        ''' constructor, so with ContactId above zero the first extractor access also loads the
        ''' contact.
        ''' </summary>
        Public ReadOnly Property Contact As GartaNia.Fundamentals.Model.AddressBook.Contact
            Get
                If _Contact Is Nothing AndAlso ContactId > 0 Then
                    'Contact with general properties (standard returned object)
                    _Contact = GartaNia.Fundamentals.Model.AddressBook.Contact.LoadById(Provider, ContactId, False, False)
                End If
                Return _Contact
            End Get
        End Property

        Private _Contact As GartaNia.Fundamentals.Model.AddressBook.Contact

        ''' <summary>
        ''' Shared across every instance: the custom field definitions are set once, through Fields
        ''' on any evaluator, and every evaluator's ExtractCustomFields reads them until
        ''' ForceReloadFields clears them.
        ''' </summary>
        Private Shared _Fields As GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
        ''' <summary>
        ''' Looks like an instance accessor but wraps the shared list, so assigning it on one
        ''' evaluator changes what every other evaluator extracts. When it is Nothing or empty, no
        ''' custom field values are collected.
        ''' </summary>
        Public Property Fields As GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            Get
                Return _Fields
            End Get
            Set(value As GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field))
                _Fields = value
            End Set
        End Property

        Private _BaseFieldTypeList As BaseFieldType()
        Private ReadOnly Property BaseFieldTypeList As BaseFieldType()
            Get
                Return _BaseFieldTypeList
            End Get
        End Property

        ''' <summary>
        ''' Offsets handed to the FieldExtractor. ExtractCustomFields zeroes the extractor's offsets
        ''' while reading custom fields and writes these values back afterwards, so they apply to
        ''' the system fields that CheckCondition reads next.
        ''' </summary>
        Private Property LocalOffsetHoursSummer As Integer
        Private Property LocalOffsetHoursWinter As Integer
        ''' <summary>
        ''' Read only by PredeterminedDate: when True, relative dates such as today are computed
        ''' from DateTime.UtcNow instead of the local DateTime.Now.
        ''' </summary>
        Public Property UseUTC As Boolean = False

        ''' <summary>
        ''' Values of the most recent CheckCondition call, keyed by bracketed lowercase names; a
        ''' field named Title gives the key [title]. CheckCondition replaces it on every call
        ''' through its backing field _ConditionValues, and EvalCondition copies it into
        ''' m_Primatives.
        ''' </summary>
        Private Property ConditionValues As GartaNiaDictionary(Of String, Object)
        ''' <summary>
        ''' VB runs instance field initializers after the base constructor call, so this sees
        ''' whatever Provider the base constructor set up. The cache goes only to the document/file
        ''' extractor built in the FieldExtractor property.
        ''' </summary>
        Private FieldExtractorCache As FieldExtractorCache = New FieldExtractorCache(Provider) 'zmena parametrov pre FieldExtract
        ''' <summary>
        ''' Uses the extractor injected by Create or Update when there is one; otherwise it builds
        ''' one on first access and keeps it. An Update call that passes Nothing resets it, so the
        ''' next access builds a fresh one.
        ''' </summary>
        Private ReadOnly Property FieldExtractor As FieldExtractor
            Get
                If _FieldExtractor Is Nothing Then
                    ' A loaded Contact selects the contact constructor, which takes the thread's
                    ' current culture name. Otherwise the extractor is built for Document and
                    ' File, either of which may be Nothing, with an empty part list and the
                    ' instance's FieldExtractorCache.
                    If Contact Is Nothing Then
                        'For Files and Documents
                        _FieldExtractor = New FieldExtractor(Provider, Document, File, New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part), False, FieldExtractorCache)
                    Else
                        'For Companies and Persons
                        _FieldExtractor = New FieldExtractor(Provider,
                                                             Contact,
                                                             System.Globalization.CultureInfo.CurrentCulture.Name,
                                                             False,
                                                             True,
                                                             CType(Nothing, GartaNia.Fundamentals.Model.MetaForms.Form))
                    End If
                End If
                Return _FieldExtractor
            End Get
        End Property

        Private _FieldExtractor As FieldExtractor
        ''' <summary>
        ''' Optional precomputed custom field values keyed by lowercase field name.
        ''' GetCustomFieldValue prefers it over asking the FieldExtractor, with a stricter rule for
        ''' documents than for files and contacts.
        ''' </summary>
        Private Property ObjectCustomFieldsDictionary As Dictionary(Of String, String)

        Private _SupportedBuiltInFieldList As List(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
        ''' <summary>
        ''' Built-in fields the caller wants exposed to conditions. The Extract*SystemFields methods
        ''' walk this list and keep only entries inside their numeric block. It is set only by the
        ''' Create overloads that take it, and a Nothing list makes those loops throw, which
        ''' CheckCondition turns into False.
        ''' </summary>
        Private ReadOnly Property SupportedBuiltInFieldList As List(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
            Get
                Return _SupportedBuiltInFieldList
            End Get
        End Property

        ''' <summary>
        ''' Shared list of the current user's group names, read by IsCurrentUserInGroup for the In
        ''' and NotIn functions.
        ''' </summary>
        Private Shared _UserGroupCache As List(Of String)
        ''' <summary>
        ''' Must be assigned before any condition using In or NotIn is evaluated. While it is
        ''' Nothing, those functions raise an exception that EvalCondition catches, and the whole
        ''' condition becomes False.
        ''' </summary>
        Public Property UserGroupCache As List(Of String)
            Get
                Return _UserGroupCache
            End Get
            Set(value As List(Of String))
                _UserGroupCache = value
            End Set
        End Property

        ''' <summary>
        ''' Lazily filled lookup tables, one per object kind, each mapping a block of
        ''' GartaniaBuiltInField values to themselves. Only ContainsKey is used, so each acts as a
        ''' membership test for a numeric range.
        ''' </summary>
        Private Shared _DocumentFields As Dictionary(Of Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField,
                                                     Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
        Private Shared _ExplorerViewFields As Dictionary(Of Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField,
                                                         Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
        Private Shared _FileFields As Dictionary(Of Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField,
                                                 Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
        Private Shared _CompanyFields As Dictionary(Of Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField,
                                                    Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
        Private Shared _PersonFields As Dictionary(Of Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField,
                                                   Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)

        ''' <summary>
        ''' Document-level built-ins, consulted by ExtractDocumentSystemFields.
        ''' </summary>
        Private Shared ReadOnly Property DocumentFields() As Dictionary(Of Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField,
                                                                            Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
            Get
                If _DocumentFields Is Nothing Then
                    _DocumentFields = New Dictionary(Of Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField,
                                               Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
                    ' Covers values 2001 through 3998 inclusive; ExtractDocumentSystemFields
                    ' ignores any listed value outside this block.
                    For i As Integer = 2001 To 3998
                        _DocumentFields.Add(i, i)
                    Next
                End If
                Return _DocumentFields
            End Get
        End Property

        ''' <summary>
        ''' Explorer-view built-ins, read for both documents and files through
        ''' ExtractSpecialSystemFields.
        ''' </summary>
        Private Shared ReadOnly Property ExplorerViewFields() As Dictionary(Of Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField,
                                                                               Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
            Get
                If _ExplorerViewFields Is Nothing Then
                    _ExplorerViewFields = New Dictionary(Of Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField,
                                                       Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
                    ' Covers values 19001 through 19998 inclusive.
                    For i As Integer = 19001 To 19998
                        _ExplorerViewFields.Add(i, i)
                    Next
                End If
                Return _ExplorerViewFields
            End Get
        End Property

        ''' <summary>
        ''' File built-ins, consulted by ExtractFileSystemFields.
        ''' </summary>
        Private Shared ReadOnly Property FileFields() As Dictionary(Of Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField,
                                                                        Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
            Get
                If _FileFields Is Nothing Then
                    _FileFields = New Dictionary(Of Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField,
                                               Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
                    ' Covers values 1001 through 1998 inclusive, so the file block and the
                    ' document block do not overlap.
                    For i As Integer = 1001 To 1998
                        _FileFields.Add(i, i)
                    Next
                End If
                Return _FileFields
            End Get
        End Property

        ''' <summary>
        ''' Company built-ins, consulted by ExtractCompanySystemFields.
        ''' </summary>
        Private Shared ReadOnly Property CompanyFields() As Dictionary(Of Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField,
                                                                          Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
            Get
                If _CompanyFields Is Nothing Then
                    _CompanyFields = New Dictionary(Of Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField,
                                                  Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
                    ' Covers values 6001 through 6998 inclusive.
                    For i As Integer = 6001 To 6998
                        _CompanyFields.Add(i, i)
                    Next
                End If
                Return _CompanyFields
            End Get
        End Property

        ''' <summary>
        ''' Person built-ins, consulted by ExtractPersonSystemFields.
        ''' </summary>
        Private Shared ReadOnly Property PersonFields() As Dictionary(Of Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField,
                                                                         Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
            Get
                If _PersonFields Is Nothing Then
                    _PersonFields = New Dictionary(Of Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField,
                                                  Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
                    ' Covers values 7001 through 7998 inclusive.
                    For i As Integer = 7001 To 7998
                        _PersonFields.Add(i, i)
                    Next
                End If
                Return _PersonFields
            End Get
        End Property

        ''' <summary>
        ''' Lookup table for the expression being evaluated, mapping each lowercase bracketed key to
        ''' its typed value. EvalCondition rebuilds it on each call, and the recursive helpers
        ''' (EvaluateExpression and the string and picker extractors) read it directly, so it is
        ''' per-instance state that lasts for one evaluation.
        ''' </summary>
        Private m_Primatives As Hashtable

        ''' <summary>
        ''' A smaller value means looser binding. EvaluateExpression starts at None and lowers the
        ''' mark as it meets operators, so JoinOperation (8, for &amp; and |) beats BoolOperation
        ''' (9, for comparisons), and the text is split at a join before any comparison.
        ''' </summary>
        Private Enum Precedence
            None = 11
            Unary = 10
            JoinOperation = 8
            BoolOperation = 9
        End Enum

        ''' <summary>
        ''' Bare evaluator with no target object: DocumentId, FileId and ContactId stay 0 and
        ''' SupportedBuiltInFieldList stays Nothing, so only custom fields and dirty values feed its
        ''' conditions.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As ConditionEvaluator
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim conditionEvaluator As New ConditionEvaluator(provider)
            Return conditionEvaluator
        End Function

        ''' <summary>
        ''' Targets an object by id only: Document and File are loaded lazily on first use, and the
        ''' FieldExtractor is built on demand. Pass 0 for the id that does not apply; when both are
        ''' above zero, the document wins in every branch.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider, ByVal documentId As Integer, ByVal fileId As Integer, ByVal localOffsetHoursSummer As Integer,
                                      ByVal localOffsetHoursWinter As Integer, ByVal SupportedBuiltInFields As List(Of Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField),
                                      ByVal BaseFieldTypeList As Enums.Designer.BaseFieldType(),
                                      ByVal objectCustomFieldsDictionary As Dictionary(Of String, String)) As ConditionEvaluator
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' The initializer writes the backing fields of SupportedBuiltInFieldList and
            ' BaseFieldTypeList directly, because those read-only properties have no setters.
            Dim conditionEvaluator As New ConditionEvaluator(provider) With {.DocumentId = documentId,
                .FileId = fileId, .LocalOffsetHoursSummer = localOffsetHoursSummer, .LocalOffsetHoursWinter = localOffsetHoursWinter,
                ._SupportedBuiltInFieldList = SupportedBuiltInFields, ._BaseFieldTypeList = BaseFieldTypeList, .ObjectCustomFieldsDictionary = objectCustomFieldsDictionary}
            Return conditionEvaluator
        End Function

        ''' <summary>
        ''' Targets an already loaded document and can reuse the caller's FieldExtractor. A Nothing
        ''' document fails on document.Id before any evaluator is returned.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider, ByVal document As Document, ByVal localOffsetHoursSummer As Integer,
                                      ByVal localOffsetHoursWinter As Integer, ByVal fieldExtractor As FieldExtractor,
                                      ByVal SupportedBuiltInFields As List(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField),
                                      ByVal BaseFieldTypeList As Enums.Designer.BaseFieldType(),
                                      ByVal objectCustomFieldsDictionary As Dictionary(Of String, String)) As ConditionEvaluator
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim Evalu As New ConditionEvaluator(provider)
            With Evalu
                .DocumentId = document.Id
                ' Injecting the object means the Document getter never reloads it, and FileId 0
                ' keeps the file branches out.
                ._Document = document
                .FileId = 0
                .LocalOffsetHoursSummer = localOffsetHoursSummer
                .LocalOffsetHoursWinter = localOffsetHoursWinter
                ' ShowDisplayValue is switched off on the passed extractor object itself, so the
                ' caller's instance sees the change too. A Nothing extractor is left for the
                ' FieldExtractor property to build later.
                ._FieldExtractor = fieldExtractor
                If (._FieldExtractor IsNot Nothing) Then
                    ._FieldExtractor.ShowDisplayValue = False
                End If
                ._SupportedBuiltInFieldList = SupportedBuiltInFields
                ._BaseFieldTypeList = BaseFieldTypeList
                .ObjectCustomFieldsDictionary = objectCustomFieldsDictionary
            End With
            Return Evalu
        End Function

        ''' <summary>
        ''' Retargets an existing evaluator at another document without rebuilding it. The built-in
        ''' field list and the type list from creation are kept.
        ''' </summary>
        Public Sub UpdateConditionEvaluatorObjectInfo(ByVal document As Document, ByVal localOffsetHoursSummer As Integer,
                                                      ByVal localOffsetHoursWinter As Integer, ByVal fieldExtractor As FieldExtractor,
                                                      ByVal objectCustomFieldsDictionary As Dictionary(Of String, String))
            Me.DocumentId = document.Id
            Me._Document = document
            ' The cached file and FileId are cleared so that file state from the previous target
            ' does not carry into this evaluation.
            Me._File = Nothing
            Me.FileId = 0
            Me.LocalOffsetHoursSummer = localOffsetHoursSummer
            Me.LocalOffsetHoursWinter = localOffsetHoursWinter
            Me._FieldExtractor = fieldExtractor
            If (Me._FieldExtractor IsNot Nothing) Then
                Me._FieldExtractor.ShowDisplayValue = False
            End If
            Me.ObjectCustomFieldsDictionary = objectCustomFieldsDictionary
        End Sub

        ''' <summary>
        ''' File counterpart of the document overload: DocumentId is 0, so the file branches are
        ''' taken, and the same extractor rules apply.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider, ByVal file As File, ByVal localOffsetHoursSummer As Integer,
                                      ByVal localOffsetHoursWinter As Integer, ByVal fieldExtractor As FieldExtractor,
                                      ByVal SupportedBuiltInFields As List(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField),
                                      ByVal BaseFieldTypeList As Enums.Designer.BaseFieldType(),
                                      ByVal objectCustomFieldsDictionary As Dictionary(Of String, String)) As ConditionEvaluator
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim EvalUat As New ConditionEvaluator(provider)
            With EvalUat
                .DocumentId = 0
                .FileId = file.Id
                ._File = file
                .LocalOffsetHoursSummer = localOffsetHoursSummer
                .LocalOffsetHoursWinter = localOffsetHoursWinter
                ._FieldExtractor = fieldExtractor
                If (._FieldExtractor IsNot Nothing) Then
                    ._FieldExtractor.ShowDisplayValue = False
                End If
                ._SupportedBuiltInFieldList = SupportedBuiltInFields
                ._BaseFieldTypeList = BaseFieldTypeList
                .ObjectCustomFieldsDictionary = objectCustomFieldsDictionary
            End With
            Return EvalUat
        End Function

        ''' <summary>
        ''' Retargets at a file, clearing the cached document and DocumentId so the document
        ''' branches, which are tested first, no longer match.
        ''' </summary>
        Public Sub UpdateConditionEvaluatorObjectInfo(ByVal file As File, ByVal localOffsetHoursSummer As Integer,
                                                      ByVal localOffsetHoursWinter As Integer, ByVal fieldExtractor As FieldExtractor,
                                                      ByVal objectCustomFieldsDictionary As Dictionary(Of String, String))
            Me.DocumentId = 0
            Me._Document = Nothing
            Me.FileId = file.Id
            Me._File = file
            Me.LocalOffsetHoursSummer = localOffsetHoursSummer
            Me.LocalOffsetHoursWinter = localOffsetHoursWinter
            Me._FieldExtractor = fieldExtractor
            If (Me._FieldExtractor IsNot Nothing) Then
                Me._FieldExtractor.ShowDisplayValue = False
            End If
            Me.ObjectCustomFieldsDictionary = objectCustomFieldsDictionary
        End Sub

        ''' <summary>
        ''' Private, so every instance comes from a Create overload.
        ''' </summary>
        Private Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub


        ''' <summary>
        ''' Contact overload. The contact's TableId later picks company or person system fields in
        ''' ExtractSystemFields, and FileId keeps its default of 0.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider, ByVal contact As GartaNia.Fundamentals.Model.AddressBook.Contact, ByVal localOffsetHoursSummer As Integer,
                                      ByVal localOffsetHoursWinter As Integer, ByVal fieldExtractor As FieldExtractor,
                                      ByVal SupportedBuiltInFields As List(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField),
                                      ByVal BaseFieldTypeList As Enums.Designer.BaseFieldType(),
                                      ByVal objectCustomFieldsDictionary As Dictionary(Of String, String)) As ConditionEvaluator
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim EvalC As New ConditionEvaluator(provider)
            With EvalC
                .DocumentId = 0
                ' ContactId comes from contact.ContactId, so a Nothing contact throws here.
                .ContactId = contact.ContactId
                ._Contact = contact
                .LocalOffsetHoursSummer = localOffsetHoursSummer
                .LocalOffsetHoursWinter = localOffsetHoursWinter
                ._FieldExtractor = fieldExtractor
                If (._FieldExtractor IsNot Nothing) Then
                    ._FieldExtractor.ShowDisplayValue = False
                End If
                ._SupportedBuiltInFieldList = SupportedBuiltInFields
                ._BaseFieldTypeList = BaseFieldTypeList
                .ObjectCustomFieldsDictionary = objectCustomFieldsDictionary
            End With
            Return EvalC

        End Function

        ''' <summary>
        ''' Clears the shared custom field list for every instance. Nothing here loads it again, so
        ''' until Fields is assigned anew, ExtractCustomFields collects no custom values.
        ''' </summary>
        Public Shared Sub ForceReloadFields()
            _Fields = Nothing
        End Sub

        ''' <summary>
        ''' Main entry point. It builds a fresh value table for the current target, lays
        ''' caller-supplied dirtyFields over it and evaluates the condition text. Any exception on
        ''' the way is logged through the provider, and the result is then False.
        ''' </summary>
        Public Function CheckCondition(provider As Provider, ByVal condition As String, ByVal dirtyFields As GartaNiaDictionary(Of String, Object), ByVal skipCheckCondition As Boolean) As Boolean
            Try
                ' An empty or Nothing condition counts as not met rather than as true.
                If (String.IsNullOrEmpty(condition)) Then Return False
                If Not skipCheckCondition Then
                    ' Unless skipCheckCondition is set, a condition that
                    ' ExplorerCellFormattingRule reports as files-only is rejected for a loaded
                    ' document, and a documents-only one for a loaded file, before any field is
                    ' read. Reading Me.Document and Me.File here can load them by id.
                    If Me.Document IsNot Nothing AndAlso ExplorerCellFormattingRule.IsConditionSupportedForFilesOnly(provider, condition) Then Return False 'falls
                    If Me.File IsNot Nothing AndAlso ExplorerCellFormattingRule.IsConditionSupportedForDocumentsOnly(provider, condition) Then Return False 'documents
                End If
                ' A new dictionary on each call, so values from an earlier target never carry into
                ' the next check.
                _ConditionValues = New GartaNiaDictionary(Of String, Object)
                ' Custom fields go in first, and the system extractors only add keys not already
                ' present. A custom field whose bracketed name equals a system field's label
                ' therefore keeps the custom value.
                ExtractCustomFields(provider, _ConditionValues)
                ExtractSystemFields(provider, _ConditionValues)
                ' Dirty values are applied last and overwrite existing keys, so unsaved edits can
                ' be tested before they are stored; a stored [amount] of 10 with a dirty [amount]
                ' of 25 is evaluated as 25. Dirty values are used as given, without GetValueObject
                ' conversion.
                If (dirtyFields IsNot Nothing) Then
                    For Each item As KeyValuePair(Of String, Object) In dirtyFields
                        If ConditionValues.ContainsKey(item.Key) Then
                            ConditionValues(item.Key) = item.Value
                        Else
                            ConditionValues.Add(item.Key, item.Value)
                        End If
                    Next
                End If
                ' EvalCondition catches errors raised while evaluating the expression; the catch
                ' below covers extraction and merging.
                Return EvalCondition(condition, _ConditionValues)
            Catch ex As Exception
                Log.LogException.LogFromServer(provider, ex.ToString, True)
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Same as the four-argument overload with the documents-only and files-only guard active.
        ''' </summary>
        Public Function CheckCondition(provider As Provider, ByVal condition As String, ByVal dirtyFields As GartaNiaDictionary(Of String, Object)) As Boolean
            Return CheckCondition(provider, condition, dirtyFields, False)
        End Function

        Private Function NeedUseIdValue(ByVal fieldName As String, ByVal type As Enums.Designer.BaseFieldType) As Boolean
            If type = Enums.Designer.BaseFieldType.BuiltInField Then
                'FIELDS SELECT
                Dim EnumField As Enums.Designer.BuiltInField = Model.MetaForms.Field.GetBuiltInFieldEnumValueFromString(fieldName)
                Dim EnumMicrosoftOfficeProperty As MicrosoftOfficeProperty.GartaniaBuiltInField = Converting.BuilInFieldToMsPropertyField(EnumField)
                Select Case EnumField
                    Case Enums.Designer.BuiltInField.ContentType_Contact
                        'Company has category id value persisted in Id field
                        Return True
                    Case Enums.Designer.BuiltInField.Contact_categories
                        Return True
                End Select
                Return False
            End If
            If (type = Enums.Designer.BaseFieldType.ComboBox OrElse type = Enums.Designer.BaseFieldType.RadioButton) Then
                Return True
            End If
            Return False
        End Function

        Private Function GetSearchColumnFieldType(ByVal fieldName As String, ByVal type As Enums.Designer.BaseFieldType) As Enums.Designer.BaseFieldType
            If type = Enums.Designer.BaseFieldType.BuiltInField Then
                'FIELDS SELECT
                type = Converting.ConvertToBaseFieldType(Converting.BuilInFieldToMsPropertyField(Model.MetaForms.Field.GetBuiltInFieldEnumValueFromString(fieldName)))
                Return type
            End If
            Return type
        End Function

        Private Function FixSearchColumnFieldName(ByVal fieldName As String, ByVal type As Enums.Designer.BaseFieldType) As String
            If type = Enums.Designer.BaseFieldType.BuiltInField Then
                'FIELDS SELECT
                Dim EnumField As Enums.Designer.BuiltInField = Model.MetaForms.Field.GetBuiltInFieldEnumValueFromString(fieldName)
                Dim EnumMicrosoftOfficeProperty As MicrosoftOfficeProperty.GartaniaBuiltInField = Converting.BuilInFieldToMsPropertyField(EnumField)
                If Not EnumMicrosoftOfficeProperty = 0 Then fieldName = System.Enum.GetName(GetType(Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField), EnumMicrosoftOfficeProperty).ToLower
                Return fieldName
            End If
            Return fieldName
        End Function

        Private Sub FixSearchColumnCheckBoxValue(ByRef value As Object)
            If value Is Nothing Then Return
            Try
                If (TypeOf value Is String AndAlso Not String.IsNullOrEmpty(CStr(value))) Then
                    If (CStr(value) = Label.GetLabel("@general_yes")) Then
                        value = True
                    ElseIf (CStr(value) = Label.GetLabel("@general_no")) Then
                        value = False
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Sub FixSearchColumnDoubleValue(ByRef value As Object)
            If value Is Nothing Then Return
            Try
                If (TypeOf value Is String AndAlso Not String.IsNullOrEmpty(CStr(value))) Then
                    Dim SDoubleValue As String = CStr(value)
                    FixStringValue(SDoubleValue)
                    Dim dValue As Double
                    If (Double.TryParse(SDoubleValue, dValue)) Then
                        value = dValue
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Fills system built-in values for one target kind, chosen in the order document, file,
        ''' contact. Documents and files also receive the explorer-view values. Contacts receive
        ''' only company or person values according to their TableId, and any other TableId adds
        ''' nothing.
        ''' </summary>
        Private Sub ExtractSystemFields(ByVal provider As Provider, ByRef mergeValues As GartaNiaDictionary(Of String, Object))
            If Me.DocumentId > 0 AndAlso Me.Document IsNot Nothing Then
                ExtractDocumentSystemFields(mergeValues)
                ExtractSpecialSystemFields(provider, mergeValues)
            ElseIf Me.FileId > 0 AndAlso Me.File IsNot Nothing Then
                ExtractFileSystemFields(provider, mergeValues)
                ExtractSpecialSystemFields(provider, mergeValues)
            ElseIf Me.ContactId > 0 AndAlso Contact IsNot Nothing Then
                If Contact.TableId = Enums.TableId.tbcontacts_company Then
                    ExtractCompanySystemFields(provider, mergeValues)
                End If
                If Contact.TableId = Enums.TableId.tbcontacts_personal Then
                    ExtractPersonSystemFields(provider, mergeValues)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Adds explorer-view built-ins for documents and files. For each listed field whose value
        ''' lies in the explorer-view block, it reads the text through FieldExtractor and converts
        ''' it with GetSystemValueObject.
        ''' </summary>
        Private Sub ExtractSpecialSystemFields(ByVal provider As Provider, ByRef mergeValues As GartaNiaDictionary(Of String, Object))
            Dim StringValue As String, KeyValue As String
            For Each item As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField In SupportedBuiltInFieldList
                If ExplorerViewFields.ContainsKey(item) Then
                    ' The key is the field's provider label, lowercased and bracketed, so
                    ' condition text must refer to a system field by that label and not by the
                    ' enum name.
                    KeyValue = "[" & Fundamentals.EnumValueToLabel.EnumValueToString(provider, item).ToLower & "]"
                    If (Not mergeValues.ContainsKey(KeyValue)) Then
                        StringValue = Me.FieldExtractor.GetSystemFieldValue(item)
                        mergeValues.Add(KeyValue, GetSystemValueObject(item, StringValue))
                    End If
                End If
            Next
            ' PlaceOfStorage and DocumentType are added whenever they are listed, even if their
            ' values fall outside the explorer-view block. When the loop above already added them,
            ' the ContainsKey test skips a second read.
            If SupportedBuiltInFieldList.Contains(MicrosoftOfficeProperty.GartaniaBuiltInField.ExplorerView_PlaceOfStorage) Then
                KeyValue = "[" & Fundamentals.EnumValueToLabel.EnumValueToString(provider, MicrosoftOfficeProperty.GartaniaBuiltInField.ExplorerView_PlaceOfStorage).ToLower & "]"
                If Not mergeValues.ContainsKey(KeyValue) Then
                    StringValue = Me.FieldExtractor.GetSystemFieldValue(MicrosoftOfficeProperty.GartaniaBuiltInField.ExplorerView_PlaceOfStorage)
                    mergeValues.Add(KeyValue, GetSystemValueObject(MicrosoftOfficeProperty.GartaniaBuiltInField.ExplorerView_PlaceOfStorage, StringValue))
                End If
            End If
            If SupportedBuiltInFieldList.Contains(MicrosoftOfficeProperty.GartaniaBuiltInField.ExplorerView_DocumentType) Then
                KeyValue = "[" & Fundamentals.EnumValueToLabel.EnumValueToString(provider, MicrosoftOfficeProperty.GartaniaBuiltInField.ExplorerView_DocumentType).ToLower & "]"
                If Not mergeValues.ContainsKey(KeyValue) Then
                    StringValue = Me.FieldExtractor.GetSystemFieldValue(MicrosoftOfficeProperty.GartaniaBuiltInField.ExplorerView_DocumentType)
                    mergeValues.Add(KeyValue, GetSystemValueObject(MicrosoftOfficeProperty.GartaniaBuiltInField.ExplorerView_DocumentType, StringValue))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Document built-ins, using the same key and conversion scheme as the special fields but
        ''' filtered by the 2001-3998 block.
        ''' </summary>
        Private Sub ExtractDocumentSystemFields(ByRef mergeValues As GartaNiaDictionary(Of String, Object))
            Dim StringValue As String, KeyValue As String
            For Each fieldItem As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField In SupportedBuiltInFieldList
                If DocumentFields.ContainsKey(fieldItem) Then
                    ' Uses the inherited Provider because this method takes no provider parameter;
                    ' the file, company and person variants use the one passed in.
                    KeyValue = "[" & Fundamentals.EnumValueToLabel.EnumValueToString(Provider, fieldItem).ToLower & "]"
                    If (Not mergeValues.ContainsKey(KeyValue)) Then
                        StringValue = Me.FieldExtractor.GetSystemFieldValue(fieldItem)
                        mergeValues.Add(KeyValue, GetSystemValueObject(fieldItem, StringValue))
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' File built-ins, filtered by the 1001-1998 block, with the same key and conversion
        ''' scheme.
        ''' </summary>
        Private Sub ExtractFileSystemFields(ByVal provider As Provider, ByRef mergeValues As GartaNiaDictionary(Of String, Object))
            Dim StringValue As String, KeyValue As String
            For Each fieldItem As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField In SupportedBuiltInFieldList
                If FileFields.ContainsKey(fieldItem) Then
                    KeyValue = "[" & Fundamentals.EnumValueToLabel.EnumValueToString(provider, fieldItem).ToLower & "]"
                    If (Not mergeValues.ContainsKey(KeyValue)) Then
                        StringValue = Me.FieldExtractor.GetSystemFieldValue(fieldItem)
                        mergeValues.Add(KeyValue, GetSystemValueObject(fieldItem, StringValue))
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Company built-ins, filtered by the 6001-6998 block; called only for contacts whose
        ''' TableId is tbcontacts_company.
        ''' </summary>
        Private Sub ExtractCompanySystemFields(ByVal provider As Provider, ByRef mergeValues As GartaNiaDictionary(Of String, Object))
            Dim StringValue As String, KeyValue As String
            For Each item As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField In SupportedBuiltInFieldList
                If CompanyFields.ContainsKey(item) Then
                    KeyValue = "[" & Fundamentals.EnumValueToLabel.EnumValueToString(provider, item).ToLower & "]"
                    If (Not mergeValues.ContainsKey(KeyValue)) Then
                        StringValue = Me.FieldExtractor.GetSystemFieldValue(item)
                        mergeValues.Add(KeyValue, GetSystemValueObject(item, StringValue))
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Person built-ins, filtered by the 7001-7998 block; called only for contacts whose
        ''' TableId is tbcontacts_personal.
        ''' </summary>
        Private Sub ExtractPersonSystemFields(ByVal provider As Provider, ByRef mergeValues As GartaNiaDictionary(Of String, Object))
            Dim StringValue As String, KeyValue As String
            For Each item As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField In SupportedBuiltInFieldList
                If PersonFields.ContainsKey(item) Then
                    KeyValue = "[" & Fundamentals.EnumValueToLabel.EnumValueToString(provider, item).ToLower & "]"
                    If (Not mergeValues.ContainsKey(KeyValue)) Then
                        StringValue = Me.FieldExtractor.GetSystemFieldValue(item)
                        mergeValues.Add(KeyValue, GetSystemValueObject(item, StringValue))
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Chooses the conversion for a system value from its base field type. A type reported as
        ''' BuiltInField is replaced by 0, so the value is converted as BaseFieldType 0 rather than
        ''' as BuiltInField.
        ''' </summary>
        Private Function GetSystemValueObject(ByVal enumItem As Model.MicrosoftOfficeProperty.GartaniaBuiltInField, ByVal stringValue As String) As Object
            Dim BaseFieldType As BaseFieldType = Converting.ConvertToBaseFieldType(enumItem)
            If (BaseFieldType = Enums.Designer.BaseFieldType.BuiltInField) Then
                'FIELDS SELECT
                BaseFieldType = 0
            End If
            Return GetValueObject(BaseFieldType, stringValue)
        End Function

        ''' <summary>
        ''' Reads every custom field definition from the shared Fields list into mergeValues, keyed
        ''' as [lowercase name]. Existing keys are not overwritten, so when a name appears twice in
        ''' the list, the first occurrence keeps its value.
        ''' </summary>
        Private Sub ExtractCustomFields(ByVal provider As Provider, ByRef mergeValues As GartaNiaDictionary(Of String, Object))
            ' Touching FieldExtractor here builds it if needed. Its offsets are zeroed while the
            ' custom fields are read, then set to this evaluator's offsets at the end, so the
            ' system fields read afterwards use the configured offsets.
            FieldExtractor.LocalOffsetHoursSummer = 0
            FieldExtractor.LocalOffsetHoursWinter = 0
            Dim CustomFields As GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field) = Fields
            If CustomFields IsNot Nothing AndAlso CustomFields.Count > 0 Then
                Dim value As String = Nothing
                Dim objValue As Object = Nothing
                Dim keyValue As String
                For i As Integer = 0 To CustomFields.Count - 1
                    keyValue = "[" & CustomFields(i).Name.ToLower & "]"
                    If Not mergeValues.ContainsKey(keyValue) Then
                        ' Picker fields stay raw strings because PickerEqual and PickerContains
                        ' parse the stored separator-delimited id text themselves.
                        If Not GartaNia.Fundamentals.Model.MetaForms.Field.IsKindOfPicker(CustomFields(i).Type) Then
                            'Extract every other fields as objects (not string)
                            value = GetCustomFieldValue(CustomFields(i))
                            ' Non-picker values become typed objects according to the field's own
                            ' Type, so comparisons on them can be numeric or date-based.
                            objValue = GetValueObject(CustomFields(i).Type, value)
                            mergeValues.Add(keyValue, objValue)
                        Else
                            'Extract All Pickers fields as string (include Categegory field!)
                            value = GetCustomFieldValue(CustomFields(i))
                            mergeValues.Add(keyValue, value)
                        End If
                    End If
                Next
            End If
            FieldExtractor.LocalOffsetHoursSummer = LocalOffsetHoursSummer
            FieldExtractor.LocalOffsetHoursWinter = LocalOffsetHoursWinter
        End Sub

        ''' <summary>
        ''' Gets the raw text of one custom field for the current target. A precomputed value from
        ''' ObjectCustomFieldsDictionary takes priority; otherwise the FieldExtractor reads it from
        ''' the object's CustomData. Returns an empty string when no target branch applies.
        ''' </summary>
        Private Function GetCustomFieldValue(ByVal field As GartaNia.Fundamentals.Model.MetaForms.Field) As String
            Dim retVal As String = String.Empty
            If Me.DocumentId > 0 AndAlso Me.Document IsNot Nothing Then
                ' For documents, a non-Nothing dictionary is authoritative: a missing name or an
                ' empty dictionary yields an empty string, and the extractor is not consulted.
                ' Only when the dictionary is Nothing does the extractor read Document.CustomData.
                If Not ObjectCustomFieldsDictionary Is Nothing Then
                    If ObjectCustomFieldsDictionary.Count > 0 AndAlso ObjectCustomFieldsDictionary.ContainsKey(field.Name.ToLower) Then
                        retVal = ObjectCustomFieldsDictionary(field.Name.ToLower)
                    Else
                        retVal = ""
                    End If
                Else
                    ' SkipMinDates is switched on before each extractor read and is not switched
                    ' back afterwards.
                    Me.FieldExtractor.SkipMinDates = True
                    retVal = Me.FieldExtractor.GetCustomFieldValue(Me.Document.CustomData, field, String.Empty, "")
                End If
            ElseIf Me.FileId > 0 AndAlso Me.File IsNot Nothing Then
                ' Files and contacts, unlike documents, fall back to the extractor when the
                ' dictionary is empty or lacks the name.
                If Not ObjectCustomFieldsDictionary Is Nothing AndAlso ObjectCustomFieldsDictionary.Count > 0 AndAlso ObjectCustomFieldsDictionary.ContainsKey(field.Name.ToLower) Then
                    retVal = ObjectCustomFieldsDictionary(field.Name.ToLower)
                Else
                    Me.FieldExtractor.SkipMinDates = True
                    retVal = Me.FieldExtractor.GetCustomFieldValue(Me.File.CustomData, field, String.Empty, "")
                End If
            ElseIf Me.ContactId > 0 AndAlso Me.Contact IsNot Nothing Then
                If Not ObjectCustomFieldsDictionary Is Nothing AndAlso ObjectCustomFieldsDictionary.Count > 0 AndAlso ObjectCustomFieldsDictionary.ContainsKey(field.Name.ToLower) Then
                    retVal = ObjectCustomFieldsDictionary(field.Name.ToLower)
                Else
                    Me.FieldExtractor.SkipMinDates = True
                    retVal = Me.FieldExtractor.GetCustomFieldValue(Contact.CustomData, field, String.Empty, "")
                End If
            End If
            Return retVal
        End Function

        ''' <summary>
        ''' Turns both '.' and ',' into the current culture's decimal separator so TryParse reads
        ''' either notation. With ',' as the separator, '12.5' becomes '12,5' and parses as 12.5,
        ''' while '1,234.5' becomes '1,234,5', which no longer parses.
        ''' </summary>
        Private Sub FixStringValue(ByRef stringValue As String)
            If (Not String.IsNullOrEmpty(stringValue)) Then
                stringValue = stringValue.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                stringValue = stringValue.Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            End If
        End Sub

        ''' <summary>
        ''' Converts field text to the object type the comparison helpers expect. A parse failure
        ''' leaves the result Nothing; the ordering comparisons treat Nothing as false, and
        ''' ObjectsEqual treats it as equal only to another Nothing.
        ''' </summary>
        Private Function GetValueObject(ByVal fieldType As BaseFieldType, ByVal stringValue As String) As Object
            Dim value As Object = Nothing

            Select Case fieldType
                Case BaseFieldType.Integer
                    ' Integer fields accept only whole numbers after separator normalisation: '42'
                    ' gives 42, while '42.0' gives Nothing.
                    FixStringValue(stringValue)
                    Dim iValue As Integer
                    If (Integer.TryParse(stringValue, iValue)) Then
                        value = iValue
                    End If
                ' Decimal fields become Double, and so do Currency fields below.
                Case BaseFieldType.Decimal
                    FixStringValue(stringValue)
                    Dim dValue As Double
                    If (Double.TryParse(stringValue, dValue)) Then
                        value = dValue
                    End If
                Case BaseFieldType.Currency
                    FixStringValue(stringValue)
                    Dim dValue As Double
                    If (Double.TryParse(stringValue, dValue)) Then
                        value = dValue
                    End If
                ' Boolean.TryParse accepts only True or False text, in any letter case; values
                ' such as '1' give Nothing.
                Case BaseFieldType.YesNo
                    Dim bValue As Boolean
                    If (Boolean.TryParse(stringValue, bValue)) Then
                        value = bValue
                    End If
                Case BaseFieldType.DateTime
                    'Pre DateTime pole: kontrola zadavania datumu prepoctom cez desatinne cislo
                    '(niekedy pri zadavani datumu cez klavesnicu sa datum da do stringbuilder-u v zlom formate)
                    'problem nastava napr. k databaze MS SQL 2008 pri zadavani datumu cez slovenske Windows
                    FixStringValue(stringValue)
                    ' Date.TryParse runs on the normalised text first. When it fails, the text is
                    ' read as an OLE Automation serial number, and any exception, such as a number
                    ' outside the OADate range, is swallowed and leaves Nothing.
                    Dim dValue As Date = Nothing
                    Try
                        If (Date.TryParse(stringValue, dValue)) Then
                            value = dValue
                        Else
                            FixStringValue(stringValue)
                            Dim doubleValue As Double = Nothing
                            If Double.TryParse(stringValue, doubleValue) Then
                                dValue = Date.FromOADate(doubleValue)
                                value = dValue
                            End If
                        End If
                        ' Only the calendar day is kept, so a serial of 45000.75 becomes midnight
                        ' of that day and equals ExactOADate(45000).
                        If (value IsNot Nothing) Then
                            value = New Date(DirectCast(value, Date).Year, DirectCast(value, Date).Month, DirectCast(value, Date).Day)
                        End If
                    Catch ex As Exception
                    End Try

                ' Empty text maps to Nothing, so IsMetaFieldEmpty reports the field empty and
                ' ordering comparisons on it are False.
                Case BaseFieldType.Text
                    If (String.IsNullOrEmpty(stringValue)) Then
                        value = Nothing
                    Else
                        value = stringValue
                    End If
                ' Empty Button text becomes the string 'False', not Nothing, so it still compares
                ' as text.
                Case BaseFieldType.Button
                    If (String.IsNullOrEmpty(stringValue)) Then
                        value = Boolean.FalseString
                    Else
                        value = stringValue
                    End If
                ' Any other type keeps the text unchanged, Nothing included.
                Case Else
                    value = stringValue
            End Select

            Return value
        End Function

        Private Function EvalCondition_(ByVal condition As String, ByVal conditionValues As GartaNiaDictionary(Of String, Object)) As Boolean
            If (Not condition.EndsWith(";")) Then condition &= ";"
            'pridanie parametrov GeneratedConditionEvaluator
            condition = condition.Replace("this.", "this.@")

            Dim codeCompiler As ICodeCompiler = New Microsoft.CSharp.CSharpCodeProvider().CreateCompiler()
            Dim parameters As CompilerParameters = New CompilerParameters
            parameters.ReferencedAssemblies.Add("system.dll")
            parameters.CompilerOptions = "/t:library"
            parameters.GenerateInMemory = True
            Dim result As System.CodeDom.Compiler.CompilerResults
            Dim conditionCode As StringBuilder = New StringBuilder("")
            conditionCode.Append("using System;" + ControlChars.CrLf)
            conditionCode.Append("namespace CSCodeEvaluator{ " + ControlChars.CrLf)
            conditionCode.Append("public class GeneratedConditionEvaluator{ " + ControlChars.CrLf)
            conditionCode.Append("private bool IsMetaFieldEmpty(object o) { return (o == null);} " + ControlChars.CrLf)

            If conditionValues IsNot Nothing AndAlso conditionValues.Count > 0 Then
                For Each item As String In conditionValues.Keys
                    If (Not String.IsNullOrEmpty(item) AndAlso Not Char.IsDigit(item(0))) Then
                        'get the object value
                        Dim o As Object = conditionValues(item)
                        item = "@" & item.ToLower
                        If o IsNot Nothing Then
                            If TypeOf o Is Integer Then
                                conditionCode.Append(String.Format("int {0} = {1};", item, FixCSharpNumericStringValue(CInt(o).ToString)) + ControlChars.CrLf)
                            ElseIf TypeOf o Is Double Then
                                conditionCode.Append(String.Format("double {0} = {1};", item, FixCSharpNumericStringValue(DirectCast(o, Double).ToString)) + ControlChars.CrLf)
                            ElseIf TypeOf o Is Boolean Then
                                conditionCode.Append(String.Format("bool {0} = {1};", item, CBool(o).ToString.ToLower) + ControlChars.CrLf)
                            ElseIf TypeOf o Is Date Then
                                Dim value As Date = CDate(o)
                                conditionCode.Append(String.Format("DateTime {0} = DateTime.FromOADate({1});", item, FixCSharpNumericStringValue(value.ToOADate.ToString)) + ControlChars.CrLf)
                            ElseIf TypeOf o Is String Then
                                conditionCode.Append(String.Format("string {0} = @""{1}"";", item, CStr(o).Replace("""", """""")) + ControlChars.CrLf)
                            End If
                        Else
                            conditionCode.Append(String.Format("object {0};", item) + ControlChars.CrLf)
                        End If
                    End If
                Next
            End If
            conditionCode.Append("public object EvalCode(){" + ControlChars.CrLf)
            conditionCode.Append("return " + condition + " " + ControlChars.CrLf)
            conditionCode.Append("} " + ControlChars.CrLf)
            conditionCode.Append("} " + ControlChars.CrLf)
            conditionCode.Append("}" + ControlChars.CrLf)

            result = codeCompiler.CompileAssemblyFromSource(parameters, conditionCode.ToString())
            If result.Errors.Count > 0 Then
                If Not String.IsNullOrEmpty(result.Errors.Item(0).ErrorText) Then
                    'May happen if one of custom fields has premissions denied from Outlook Add-In user, anyway the field should be validated before drawing it as visible (before defining right arguments)
                    If Not result.Errors.Item(0).ErrorText.Contains("cannot be applied to operands of type") Then
                        Log.LogException.LogFromServer(Provider, "ConditionEvaluator.EvalCondition: unable to compile code" + ControlChars.CrLf + result.Errors.Item(0).ErrorText, True)
                    End If
                End If
                Return False
            Else
                Dim instance As Object = result.CompiledAssembly.CreateInstance("CSCodeEvaluator.GeneratedConditionEvaluator")
                Dim retObj As Object = instance.GetType.GetMethod("EvalCode").Invoke(instance, Nothing)
                If retObj IsNot Nothing AndAlso TypeOf retObj Is Boolean Then
                    Return CBool(retObj)
                End If
                Return False
            End If

        End Function

        Private Shared Function FixCSharpNumericStringValue(ByVal stringValue As String) As String
            If (String.IsNullOrEmpty(stringValue)) Then
                Return String.Empty
            End If
            stringValue = stringValue.Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
            stringValue = stringValue.Replace(",", ".")
            Return stringValue
        End Function

        Public Overrides Sub Reload()

        End Sub

        ''' <summary>
        ''' Prepares the condition for EvaluateExpression. It strips trailing semicolons, copies the
        ''' values into m_Primatives with lowercased keys, and rewrites each two-character operator
        ''' to a single character, so the scanner can recognise operators one character at a time.
        ''' </summary>
        Private Function EvalCondition(condition As String, conditionValues As GartaNiaDictionary(Of String, Object)) As Boolean

            If String.IsNullOrEmpty(condition) Then Return False
            If condition.EndsWith(";") Then
                condition = condition.TrimEnd(";"c)
            End If

            Dim retVal As Boolean = False

            ' When two keys differ only in case, the first one met during enumeration is kept. The
            ' condition text itself is not lowercased, so a field reference matches only when
            ' written in lower case, as in [amount].
            m_Primatives = New Hashtable
            If Not conditionValues Is Nothing AndAlso conditionValues.Count > 0 Then
                For Each key As String In conditionValues.Keys()
                    If Not m_Primatives.ContainsKey(key.ToLower) Then
                        m_Primatives.Add(key.ToLower, conditionValues(key))
                    End If
                Next
            End If

            Try
                ' Order matters: '==' becomes '=' before the others run, and the rewrite covers
                ' the whole text, literal arguments included. For example,
                ' '[amount]>=10&&[state]!=StringValue(x)' becomes
                ' '[amount]~10&[state]^StringValue(x)'. A lone '>' or '<' stays as it is.
                condition = condition.Replace("==", "=")
                condition = condition.Replace("!=", "^")
                condition = condition.Replace(">=", "~")
                condition = condition.Replace("<=", "'")
                condition = condition.Replace("&&", "&")
                condition = condition.Replace("||", "|")
                ' CBool converts the top-level result: a Boolean passes through and Nothing gives
                ' False. A plain value such as unmatched text makes CBool throw, which is caught
                ' and gives False.
                retVal = CBool(EvaluateExpression(condition))
            Catch ex As Exception
                retVal = False
            End Try

            Return retVal

        End Function

        ''' <summary>
        ''' Recursive evaluator over the rewritten text. It scans for the loosest operator outside
        ''' parentheses; if it finds one, it evaluates both sides and combines them. Otherwise it
        ''' peels outer parentheses, dispatches a known function call, looks the text up as a value
        ''' key, or returns the text itself as a literal.
        ''' </summary>
        Private Function EvaluateExpression(expression As String) As Object

            ' Empty text, such as an empty side of an operator, yields Boolean False.
            If String.IsNullOrEmpty(expression) Then Return False

            Dim depth As Integer        ' Keep track of parentheses
            Dim minPrec As Precedence = Precedence.None
            Dim minPrecIndex As Integer     ' Index in e of the lowest-precedence operator
            Dim place As Integer = 0    ' Used in For loop below
            Dim theExpression As String = expression
            Dim length As Integer = theExpression.Length

            'Prazdny retazec
            If (String.IsNullOrEmpty(theExpression)) Then Return False

            ' Get the lowest-precedence operator in expression.
            While True
                ' Reads one character per step. Spaces are skipped for operator detection but not
                ' removed, so they stay part of any operand and of its key lookup.
                Dim s As String = theExpression.Substring(place, 1)
                Dim needsChecking As Boolean = False

                If s <> " " Then
                    ' Only characters at depth 0 count as operators, so anything inside
                    ' parentheses, function arguments included, is left for a recursive call.
                    If s = "(" Then
                        depth += 1
                        needsChecking = True
                    ElseIf s = ")" Then
                        depth -= 1
                        needsChecking = False
                        ' A ')' without an earlier '(' is reported at once; an unclosed '(' is
                        ' reported after the scan.
                        If depth < 0 Then
                            Throw New FormatException(Label.GetLabel("@Expression_TooManyCloseParentheses", expression))
                        End If
                    ElseIf (depth = 0) Then
                        Select Case (s)
                            Case "=", ">", "<", "&", "|", "^", "~", "'"
                                needsChecking = True
                                Select Case s
                                    Case "&", "|"
                                        ' Because the test is >=, each later & or | replaces the
                                        ' earlier one. The split therefore falls at the rightmost
                                        ' join, and chains group from the left: 'a&b|c' is
                                        ' evaluated as (a&b) | c, since & and | have equal rank.
                                        If minPrec >= Precedence.JoinOperation Then
                                            minPrec = Precedence.JoinOperation
                                            minPrecIndex = place
                                        End If
                                    Case "=", ">", "<", "^", "~", "'"
                                        ' A comparison is recorded only while no join has been
                                        ' seen. It too moves to the rightmost comparison, so
                                        ' 'a=b=c' splits at the second '='.
                                        If minPrec >= Precedence.BoolOperation Then
                                            minPrec = Precedence.BoolOperation
                                            minPrecIndex = place
                                        End If
                                End Select
                        End Select
                    End If
                End If

                place += 1
                If place >= length Then
                    Exit While
                End If

            End While    ' Searching the for the lowest-prec. operator

            If depth <> 0 Then Throw New FormatException(Label.GetLabel("@Expression_MissingCloseParenthesis", expression))
            ' A minPrec below None means an operator was found at depth 0, and that single
            ' character splits the text into the two operands.
            If minPrec < Precedence.None Then
                Dim lhs As String = theExpression.Substring(0, minPrecIndex)
                Dim rhs As String = theExpression.Substring(minPrecIndex + 1)
                Dim oper As String = theExpression.Substring(minPrecIndex, 1)

                Select Case oper
                    Case "=", "^", ">", "<", "~", "'", "&", "|"
                        ' Both operands are evaluated before the operator is applied, so & and |
                        ' do not short-circuit, and an error on either side fails the whole
                        ' condition.
                        Dim lexprCond = EvaluateExpression(lhs)
                        Dim rexprCond = EvaluateExpression(rhs)
                        Select Case oper
                            Case "="
                                Return ObjectsEqual(lexprCond, rexprCond)
                            Case "^"
                                Return Not ObjectsEqual(lexprCond, rexprCond)
                            Case "<"
                                Return CompareObjectsLess(lexprCond, rexprCond)
                            Case ">"
                                Return CompareObjectsMore(lexprCond, rexprCond)
                            Case "'"
                                Return CompareObjectsLessEqual(lexprCond, rexprCond)
                            Case "~"
                                Return CompareObjectsMoreEqual(lexprCond, rexprCond)
                            Case "&", "|"
                                ' Evaluate the two logical operands 
                                Dim lExprBool As Object = Nothing
                                Dim rExprBool As Object = Nothing
                                lExprBool = lexprCond
                                rExprBool = rexprCond
                                ' Now, return the result in a way based on the operator.
                                Select Case oper
                                    Case "&"
                                        Return ExecuteAndOperation(lExprBool, rExprBool)
                                    Case "|"
                                        Return ExecuteOrOperation(lExprBool, rExprBool)
                                End Select
                        End Select
                End Select
            End If


            ' Outer parentheses are removed and the inner text is evaluated again, so '([a]=1)'
            ' evaluates '[a]=1'. Text like '(a)&(b)' never reaches this point, because the & at
            ' depth 0 was split first.
            If theExpression.StartsWith("(") And theExpression.EndsWith(")") Then
                Return EvaluateExpression(theExpression.Substring(1, length - 2))

            ElseIf length > 5 And theExpression.EndsWith(")") Then
                ' A call has the form Name(args), with the name taken from the text before the
                ' first '(' and args from everything between that '(' and the final ')'. Names
                ' match case-sensitively; an unknown name falls through, and the text is treated
                ' as a key or a literal.
                Dim indexOfLeftBracket As Integer = theExpression.IndexOf("(")
                If indexOfLeftBracket > 0 Then
                    Dim lhs As String = theExpression.Substring(0, indexOfLeftBracket).Trim
                    Dim rhs As String = theExpression.Substring(indexOfLeftBracket + 1, length - indexOfLeftBracket - 2)

                    Select Case lhs
                        ' Evaluates its argument first. Nothing, a Date equal to General.MIN_DATE,
                        ' or an empty string count as empty; any other value, numbers and Booleans
                        ' included, counts as filled. An unknown key comes back as its own text
                        ' and therefore reads as filled.
                        Case "IsMetaFieldEmpty"
                            Dim mfvalue As Object = EvaluateExpression(rhs)
                            If mfvalue Is Nothing Then Return True
                            If (TypeOf mfvalue Is Date) Then
                                'Datovy typ
                                Return Date.Compare(CDate(mfvalue), GartaNia.Fundamentals.General.MIN_DATE) = 0
                            End If
                            If TypeOf mfvalue Is String Then
                                Return String.IsNullOrEmpty(mfvalue.ToString)
                            End If
                            Return False
                        ' True only for Nothing or an empty string; unlike IsMetaFieldEmpty, a
                        ' minimum date is not treated as empty here.
                        Case "String_IsNullOrEmpty"
                            Dim mfvalue As Object = EvaluateExpression(rhs)
                            If mfvalue Is Nothing OrElse TypeOf mfvalue Is String AndAlso String.IsNullOrEmpty(DirectCast(mfvalue, String)) Then
                                Return True
                            Else
                                Return False
                            End If
                        ' Returns the raw argument without evaluating it. Because the argument
                        ' sits inside parentheses, a literal may contain spaces or operator
                        ' characters without being split.
                        Case "StringValue"
                            Return rhs

                        ' The argument is an OLE Automation serial; its day becomes a Date value
                        ' that can be compared with date fields.
                        Case "ExactOADate"
                            'Exact OA Date
                            Return ExactOADate(rhs)

                        ' The argument is 'type,period', resolved against the current date.
                        Case "PredeterminedDate"
                            Return PredeterminedDate(rhs)
                        ' Contains, StartsWith and EndsWith take 'key,Wrapper(text)'. The key is
                        ' looked up as written rather than evaluated, and the text is whatever the
                        ' wrapper's parentheses enclose.
                        Case "Contains"
                            Return Contains(rhs)
                        Case "StartsWith"
                            Return StartsWith(rhs)
                        Case "EndsWith"
                            Return EndsWith(rhs)
                        ' The negated forms invert the whole result, so when the key is missing or
                        ' the text cannot be extracted, DoNotContain and its siblings return True.
                        Case "DoNotContain"
                            Return Not Contains(rhs)
                        Case "DoNotStartsWith"
                            Return Not StartsWith(rhs)
                        Case "DoNotEndsWith"
                            Return Not EndsWith(rhs)
                        ' Expects '[current_user],"Group"' and checks the group name against the
                        ' shared group list.
                        Case "In"
                            'Only for current USER (for current user group list)
                            Return IsCurrentUserInGroup(rhs)
                        Case "NotIn"
                            'Only for current USER (for current user group list)
                            Return Not IsCurrentUserInGroup(rhs)
                        ' Takes 'key,id list'; PickerContains does the parsing and matching.
                        Case "PickerContainAll"
                            'Picker contain all values [pickerContainAll(codelist (1,2,3))]
                            Return PickerContains(rhs)
                        Case "PickerNotContainAny"
                            'Picker contain all values [pickerNotContainAny(codelist (1,2,3))]
                            Return Not PickerContains(rhs)
                        ' Takes 'key,value'; the stored picker text must equal the value once both
                        ' are trimmed.
                        Case "PickerEqual"
                            'Picker is equal to value
                            Return PickerEqual(rhs)
                        Case "NotPickerEqual"
                            'Picker is not equal to value
                            Return Not PickerEqual(rhs)
                    End Select
                End If
            End If

            ' The lookup is exact against the lowercased keys, so the operand must match including
            ' its brackets and without surrounding spaces.
            If m_Primatives.Contains(theExpression) Then
                Try
                    Return m_Primatives(theExpression)
                Catch ex As Exception
                    Throw New FormatException(Label.GetLabel("@Expression_WrongValue", theExpression, m_Primatives(theExpression).ToString))
                End Try
            Else
                ' Anything else is a literal and comes back as a String, such as '10' in
                ' '[amount]>10'; the comparison helpers parse it against the other side's type.
                Return theExpression
            End If

        End Function

        ''' <summary>
        ''' Splits at the first comma. The left part must be exactly '[current_user]'; the right
        ''' part, with all double quotes removed and then trimmed, must equal a trimmed entry of
        ''' UserGroupCache, case-sensitively. For example, '[current_user],"Sales "' matches an
        ''' entry ' Sales'. No comma, or a comma in the first position, gives False.
        ''' </summary>
        Private Function IsCurrentUserInGroup(ByVal rexprObject As String) As Boolean
            Dim retVal As Boolean
            Dim lhs As String = Nothing, rhs As String = Nothing
            Dim valuesSeparator As Integer = rexprObject.IndexOf(",")
            If valuesSeparator > 0 Then
                lhs = rexprObject.Substring(0, valuesSeparator)
                rhs = rexprObject.Substring(valuesSeparator + 1, rexprObject.Length - valuesSeparator - 1)
            End If
            If lhs = "[current_user]" Then
                retVal = UserGroupCache.Where(Function(Item) Item.Trim = rhs.Replace("""", "").Trim).Count > 0
            Else
                retVal = False
            End If
            Return retVal
        End Function

        ''' <summary>
        ''' Equality in which the left operand decides the type, which is why a field reference
        ''' belongs on the left. '[n]=5' compares an Integer with the parsed '5', while '5=[n]'
        ''' compares text with an Integer, finds no rule, throws, and makes the condition False. Two
        ''' Nothings are equal; Nothing against a value is not.
        ''' </summary>
        Private Function ObjectsEqual(lexprObject As Object, rexprObject As Object) As Boolean
            If lexprObject Is Nothing Then
                Return rexprObject Is Nothing
            End If
            If rexprObject Is Nothing Then
                Return lexprObject Is Nothing
            End If

            ' Two Dates compare by calendar day only, ignoring the time of day.
            If lexprObject.GetType Is GetType(Date) AndAlso rexprObject.GetType Is GetType(Date) Then
                Return DirectCast(lexprObject, Date).Date = DirectCast(rexprObject, Date).Date
            End If

            ' A Double compares with another Double, or with text prepared by FixDouble; text that
            ' does not parse throws.
            If TypeOf (lexprObject) Is Double Then
                If TypeOf (rexprObject) Is Double Then
                    Return CDbl(lexprObject) = CDbl(rexprObject)
                ElseIf TypeOf (rexprObject) Is String Then
                    Dim rd = Double.Parse(FixDouble(CStr(rexprObject)))
                    Return CDbl(lexprObject) = rd
                End If
            ElseIf TypeOf (lexprObject) Is Integer Then
                ' Integer text is parsed without separator fixing, so '5.0' throws rather than
                ' matching 5.
                If TypeOf (rexprObject) Is Integer Then
                    Return CInt(lexprObject) = CInt(rexprObject)
                ElseIf TypeOf (rexprObject) Is String Then
                    Dim ri = Integer.Parse(CStr(rexprObject))
                    Return CInt(lexprObject) = ri
                End If
            ElseIf TypeOf (lexprObject) Is Boolean Then
                ' Boolean.Parse takes 'true' or 'false' in any letter case; other text throws.
                If TypeOf (rexprObject) Is Boolean Then
                    Return CBool(lexprObject) = CBool(rexprObject)
                ElseIf TypeOf (rexprObject) Is String Then
                    Dim rb = Boolean.Parse(CStr(rexprObject))
                    Return CBool(lexprObject) = rb
                End If
            ElseIf TypeOf (lexprObject) Is String Then
                ' Two strings compare with the VB '=' operator over their full text.
                If TypeOf (rexprObject) Is String Then
                    Return CStr(lexprObject) = CStr(rexprObject)
                End If
            End If

            ' Any other pairing, such as a Date against text or a Double against an Integer,
            ' throws, and EvalCondition turns that into False.
            Throw New Exception("Unable to execute operation '=' for given objects!")
        End Function

        ''' <summary>
        ''' Strict less-than with the same type rules as ObjectsEqual. Here, however, a Nothing
        ''' operand or an unhandled pairing returns False instead of throwing, and Dates compare
        ''' including their time of day.
        ''' </summary>
        Private Function CompareObjectsLess(lexprObject As Object, rexprObject As Object) As Boolean
            If lexprObject Is Nothing OrElse rexprObject Is Nothing Then Return False

            If lexprObject.GetType Is GetType(Date) AndAlso rexprObject.GetType Is GetType(Date) Then
                Return DirectCast(lexprObject, Date) < DirectCast(rexprObject, Date)
            End If

            If TypeOf (lexprObject) Is Double Then
                If TypeOf (rexprObject) Is Double Then
                    Return CDbl(lexprObject) < CDbl(rexprObject)
                ElseIf TypeOf (rexprObject) Is String Then
                    Dim rd = Double.Parse(FixDouble(CStr(rexprObject)))
                    Return CDbl(lexprObject) < rd
                End If
            ElseIf TypeOf (lexprObject) Is Integer Then
                If TypeOf (rexprObject) Is Integer Then
                    Return CInt(lexprObject) < CInt(rexprObject)
                ElseIf TypeOf (rexprObject) Is String Then
                    Dim ri = Integer.Parse(CStr(rexprObject))
                    Return CInt(lexprObject) < ri
                End If
            ElseIf TypeOf (lexprObject) Is Boolean AndAlso TypeOf (rexprObject) Is Boolean Then
                ' Ordering two Booleans is refused with an exception, which makes the condition
                ' False.
                Throw New Exception("Unable to execute operation '<' for boolean objects!")
            ElseIf TypeOf (lexprObject) Is String Then
                If TypeOf (rexprObject) Is String Then
                    Return CStr(lexprObject) < CStr(rexprObject)
                End If
            End If

            ' Unhandled pairings, such as a Date against literal text, are simply reported as not
            ' less.
            Return False
        End Function

        ''' <summary>
        ''' Greater-than counterpart of CompareObjectsLess, with the same Nothing, type and
        ''' exception rules.
        ''' </summary>
        Private Function CompareObjectsMore(lexprObject As Object, rexprObject As Object) As Boolean
            If lexprObject Is Nothing OrElse rexprObject Is Nothing Then Return False

            If lexprObject.GetType Is GetType(Date) AndAlso rexprObject.GetType Is GetType(Date) Then
                Return DirectCast(lexprObject, Date) > DirectCast(rexprObject, Date)
            End If

            If TypeOf (lexprObject) Is Double Then
                If TypeOf (rexprObject) Is Double Then
                    Return CDbl(lexprObject) > CDbl(rexprObject)
                ElseIf TypeOf (rexprObject) Is String Then
                    Dim rd = Double.Parse(FixDouble(CStr(rexprObject)))
                    Return CDbl(lexprObject) > rd
                End If
            ElseIf TypeOf (lexprObject) Is Integer Then
                If TypeOf (rexprObject) Is Integer Then
                    Return CInt(lexprObject) > CInt(rexprObject)
                ElseIf TypeOf (rexprObject) Is String Then
                    Dim ri = Integer.Parse(CStr(rexprObject))
                    Return CInt(lexprObject) > ri
                End If
            ElseIf TypeOf (lexprObject) Is Boolean AndAlso TypeOf (rexprObject) Is Boolean Then
                Throw New Exception("Unable to execute operation '>' for boolean objects!")
            ElseIf TypeOf (lexprObject) Is String Then
                If TypeOf (rexprObject) Is String Then
                    Return CStr(lexprObject) > CStr(rexprObject)
                End If
            End If

            Return False

        End Function

        ''' <summary>
        ''' Less-or-equal counterpart, reached through the quote character that '&lt;=' was
        ''' rewritten to. Nothing on either side gives False, even when both sides are Nothing.
        ''' </summary>
        Private Function CompareObjectsLessEqual(lexprObject As Object, rexprObject As Object) As Boolean
            If lexprObject Is Nothing OrElse rexprObject Is Nothing Then Return False

            If lexprObject.GetType Is GetType(Date) AndAlso rexprObject.GetType Is GetType(Date) Then
                Return DirectCast(lexprObject, Date) <= DirectCast(rexprObject, Date)
            End If

            If TypeOf (lexprObject) Is Double Then
                If TypeOf (rexprObject) Is Double Then
                    Return CDbl(lexprObject) <= CDbl(rexprObject)
                ElseIf TypeOf (rexprObject) Is String Then
                    Dim rd = Double.Parse(FixDouble(CStr(rexprObject)))
                    Return CDbl(lexprObject) <= rd
                End If
            ElseIf TypeOf (lexprObject) Is Integer Then
                If TypeOf (rexprObject) Is Integer Then
                    Return CInt(lexprObject) <= CInt(rexprObject)
                ElseIf TypeOf (rexprObject) Is String Then
                    Dim ri = Integer.Parse(CStr(rexprObject))
                    Return CInt(lexprObject) <= ri
                End If
            ElseIf TypeOf (lexprObject) Is Boolean AndAlso TypeOf (rexprObject) Is Boolean Then
                Throw New Exception("Unable to execute operation '<=' for boolean objects!")
            ElseIf TypeOf (lexprObject) Is String Then
                If TypeOf (rexprObject) Is String Then
                    Return CStr(lexprObject) <= CStr(rexprObject)
                End If
            End If

            Return False

        End Function

        ''' <summary>
        ''' Greater-or-equal counterpart, reached through the '~' that '&gt;=' was rewritten to,
        ''' with the same rules.
        ''' </summary>
        Private Function CompareObjectsMoreEqual(lexprObject As Object, rexprObject As Object) As Boolean
            If lexprObject Is Nothing OrElse rexprObject Is Nothing Then Return False

            If lexprObject.GetType Is GetType(Date) AndAlso rexprObject.GetType Is GetType(Date) Then
                Return DirectCast(lexprObject, Date) >= DirectCast(rexprObject, Date)
            End If

            If TypeOf (lexprObject) Is Double Then
                If TypeOf (rexprObject) Is Double Then
                    Return CDbl(lexprObject) >= CDbl(rexprObject)
                ElseIf TypeOf (rexprObject) Is String Then
                    Dim rd = Double.Parse(FixDouble(CStr(rexprObject)))
                    Return CDbl(lexprObject) >= rd
                End If
            ElseIf TypeOf (lexprObject) Is Integer Then
                If TypeOf (rexprObject) Is Integer Then
                    Return CInt(lexprObject) >= CInt(rexprObject)
                ElseIf TypeOf (rexprObject) Is String Then
                    Dim ri = Integer.Parse(CStr(rexprObject))
                    Return CInt(lexprObject) >= ri
                End If
            ElseIf TypeOf (lexprObject) Is Boolean AndAlso TypeOf (rexprObject) Is Boolean Then
                Throw New Exception("Unable to execute operation '>=' for boolean objects!")
            ElseIf TypeOf (lexprObject) Is String Then
                If TypeOf (rexprObject) Is String Then
                    Return CStr(lexprObject) >= CStr(rexprObject)
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' Both operands must already be Boolean; Nothing or any other type throws. A bare text
        ''' field used as one part of an &amp; therefore fails the whole check.
        ''' </summary>
        Private Function ExecuteAndOperation(lexprObject As Object, rexprObject As Object) As Boolean
            If lexprObject Is Nothing OrElse rexprObject Is Nothing Then Throw New Exception("Unable to execute operation '&' when objects are not filled!")

            If TypeOf (lexprObject) Is Boolean AndAlso TypeOf (rexprObject) Is Boolean Then
                Return CBool(lexprObject) And CBool(rexprObject)
            End If
            Throw New Exception("Unable to execute operation '&' for not boolean objects!")
        End Function

        ''' <summary>
        ''' Same rules as ExecuteAndOperation, combining with Or.
        ''' </summary>
        Private Function ExecuteOrOperation(lexprObject As Object, rexprObject As Object) As Boolean
            If lexprObject Is Nothing OrElse rexprObject Is Nothing Then Throw New Exception("Unable to execute operation '|' when objects are not filled!")

            If TypeOf (lexprObject) Is Boolean AndAlso TypeOf (rexprObject) Is Boolean Then
                Return CBool(lexprObject) Or CBool(rexprObject)
            End If
            Throw New Exception("Unable to execute operation '|' for not boolean objects!")
        End Function

        ''' <summary>
        ''' Parses the serial through FixDouble, so '45000.5' and '45000,5' both work in any
        ''' culture, and drops the time part.
        ''' </summary>
        Private Function ExactOADate(value As String) As Date
            Return Date.FromOADate(Double.Parse(FixDouble(value))).Date
        End Function

        ''' <summary>
        ''' Turns 'type,period' into a date relative to now. The first token is read as an
        ''' Enums.PredeterminedDate value and the second as a day count used by DaysAgo and InDays;
        ''' other types ignore the count, but it must still parse.
        ''' </summary>
        Private Function PredeterminedDate(value As String) As Date
            Dim toks() As String = value.Split(","c)
            ' Any other number of tokens yields Date.MinValue. A non-numeric token throws, and
            ' EvalCondition turns that into False.
            If toks Is Nothing OrElse toks.Count <> 2 Then Return Date.MinValue
            Dim period As Integer = Integer.Parse(toks(1))
            Dim value_type As Enums.PredeterminedDate = Integer.Parse(toks(0))
            Dim result As Date = Date.MinValue
            Dim dateTimeNow As Date = DateTime.Now
            If UseUTC Then
                dateTimeNow = DateTime.UtcNow
            End If
            Select Case value_type
                ' Today, Tommorow and Yesterday keep only the date part, so a date field set to
                ' that calendar day matches.
                Case Enums.PredeterminedDate.Today
                    result = dateTimeNow.Date
                Case Enums.PredeterminedDate.Tommorow
                    result = dateTimeNow.AddDays(1).Date
                Case Enums.PredeterminedDate.Yesterday
                    result = dateTimeNow.AddDays(-1).Date
                ' With a period of 3, DaysAgo gives the day three days before today, and InDays
                ' gives the day three days after.
                Case Enums.PredeterminedDate.DaysAgo
                    result = dateTimeNow.AddDays(-period).Date
                Case Enums.PredeterminedDate.InDays
                    result = dateTimeNow.AddDays(period).Date
                ' January 1 of the current year.
                Case Enums.PredeterminedDate.ThisYear
                    result = (New Date(dateTimeNow.Year, 1, 1)).Date
                ' First day of the current quarter: for May, (5-1)\3 = 1 and 3*1+1 = 4, giving
                ' April 1.
                Case Enums.PredeterminedDate.ThisQuarter
                    result = (New Date(dateTimeNow.Year, 3 * ((dateTimeNow.Month - 1) \ 3) + 1, 1)).Date
                Case Enums.PredeterminedDate.ThisWeek
                    ' Days back to the culture's first day, kept in 0..6. With Monday (1) first and
                    ' today a Wednesday (3), (3-1+7) Mod 7 = 2 days back, to this week's Monday.
                    result = dateTimeNow.AddDays(-((dateTimeNow.DayOfWeek - System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.FirstDayOfWeek + 7) Mod 7)).Date
                ' Start of next week: with Monday as the first day and today a Wednesday, the
                ' offset is 2, so 7-2 = 5 days ahead lands on next Monday.
                Case Enums.PredeterminedDate.NextWeek
                    result = dateTimeNow.AddDays(7 - ((dateTimeNow.DayOfWeek - System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.FirstDayOfWeek + 7) Mod 7)).Date
                Case Enums.PredeterminedDate.LastYear
                    result = (New Date(dateTimeNow.Year, 12, 31)).Date
                Case Enums.PredeterminedDate.LastQuarter
                    result = (New Date(dateTimeNow.Year, 3 * ((dateTimeNow.Month - 1) \ 3) + 1, 1)).AddMonths(3).AddDays(-1).Date
                Case Enums.PredeterminedDate.ThisMonth
                    result = dateTimeNow.AddDays(6 - ((dateTimeNow.DayOfWeek - System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.FirstDayOfWeek + 7) Mod 7)).Date
                Case Enums.PredeterminedDate.NextMonth
                    result = dateTimeNow.AddDays(13 - ((dateTimeNow.DayOfWeek - System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.FirstDayOfWeek + 7) Mod 7)).Date
            End Select
            Return result
        End Function

        ''' <summary>
        ''' True when the key's value contains the wrapped text, compared ordinally and
        ''' case-sensitively; a missing key or missing text gives False.
        ''' </summary>
        Private Function Contains(value As String) As Boolean
            Dim stringValue1 As String = Nothing
            Dim stringValue2 As String = Nothing
            ExtractValuesForStringOperations(value, stringValue1, stringValue2)
            If stringValue1 Is Nothing OrElse stringValue2 Is Nothing Then Return False
            Return stringValue1.Contains(stringValue2)
        End Function

        ''' <summary>
        ''' Uses String.StartsWith(String), which compares with the current culture and is
        ''' case-sensitive; a missing side gives False.
        ''' </summary>
        Private Function StartsWith(value As String) As Boolean
            Dim stringValue1 As String = Nothing
            Dim stringValue2 As String = Nothing
            ExtractValuesForStringOperations(value, stringValue1, stringValue2)
            If stringValue1 Is Nothing OrElse stringValue2 Is Nothing Then Return False
            Return stringValue1.StartsWith(stringValue2)
        End Function

        ''' <summary>
        ''' Uses String.EndsWith(String), with the same culture-sensitive, case-sensitive comparison
        ''' and the same False for a missing side.
        ''' </summary>
        Private Function EndsWith(value As String) As Boolean
            Dim stringValue1 As String = Nothing
            Dim stringValue2 As String = Nothing
            ExtractValuesForStringOperations(value, stringValue1, stringValue2)
            If stringValue1 Is Nothing OrElse stringValue2 Is Nothing Then Return False
            Return stringValue1.EndsWith(stringValue2)
        End Function

        ''' <summary>
        ''' Parses 'key,Wrapper(text)'. '[title],StringValue(abc)' splits at the first comma;
        ''' '[title]' is looked up and converted with CStr, and from 'StringValue(abc)' the text
        ''' between its first '(' and final ')' gives 'abc'. Commas after the first belong to the
        ''' text. A missing key, no comma, or a right side not ending in ')' leaves the matching
        ''' output Nothing.
        ''' </summary>
        Private Sub ExtractValuesForStringOperations(expr As String, ByRef stringValue1 As String, ByRef stringValue2 As String)
            If String.IsNullOrEmpty(expr) Then Return
            Dim valuesSeparator As Integer = expr.IndexOf(",")
            If valuesSeparator > 0 Then
                Dim lhs As String = expr.Substring(0, valuesSeparator)
                Dim rhs As String = expr.Substring(valuesSeparator + 1, expr.Length - valuesSeparator - 1)
                If m_Primatives.Contains(lhs) Then
                    stringValue1 = CStr(m_Primatives(lhs))
                End If
                ' The wrapper name itself is not checked; any name followed by parentheses works.
                If rhs.EndsWith(")") Then
                    valuesSeparator = rhs.IndexOf("(")
                    If valuesSeparator > 0 Then
                        stringValue2 = rhs.Substring(valuesSeparator + 1, rhs.Length - valuesSeparator - 2)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Splits 'key,value' at the first comma: the key's stored picker text goes to
        ''' stringValue1, and the trimmed remainder, unevaluated, goes to stringValue2.
        ''' </summary>
        Private Sub ExtractValuesForPickersOperations(ByVal expr As String, ByRef stringValue1 As String, ByRef stringValue2 As String)
            If String.IsNullOrEmpty(expr) Then Return
            Dim valuesSeparator As Integer = expr.IndexOf(",")
            If valuesSeparator > 0 Then
                'Identify
                Dim lhs As String = expr.Substring(0, valuesSeparator)
                Dim rhs As String = expr.Substring(valuesSeparator + 1, expr.Length - valuesSeparator - 1).Trim
                'Picker list
                If m_Primatives.Contains(lhs) Then
                    stringValue1 = CStr(m_Primatives(lhs))
                End If
                'Picker value
                stringValue2 = rhs
            End If
        End Sub

        ''' <summary>
        ''' Both sides are trimmed and compared ordinally. An empty or missing side gives False, so
        ''' NotPickerEqual is True for an unset picker.
        ''' </summary>
        Private Function PickerEqual(ByVal value As String) As Boolean
            Dim stringValue1 As String = Nothing
            Dim stringValue2 As String = Nothing
            ExtractValuesForPickersOperations(value, stringValue1, stringValue2)
            If String.IsNullOrEmpty(stringValue1) OrElse String.IsNullOrEmpty(stringValue2) Then Return False
            Return stringValue1.Trim.Equals(stringValue2.Trim)
        End Function

        ''' <summary>
        ''' True only when every id in the given list appears in the stored picker text; an empty or
        ''' missing side gives False.
        ''' </summary>
        Private Function PickerContains(ByVal value As String) As Boolean
            Dim stringValue1 As String = Nothing
            Dim stringValue2 As String = Nothing
            ExtractValuesForPickersOperations(value, stringValue1, stringValue2)
            If String.IsNullOrEmpty(stringValue1) OrElse String.IsNullOrEmpty(stringValue2) Then Return False
            Return PickerContains_Compare(stringValue1, stringValue2)
        End Function

        ''' <summary>
        ''' Parses both texts as integer lists, first with spaces as separators and then with
        ''' semicolons, and requires every right-hand id to appear on the left. A stored '3 5 8'
        ''' checked against '5 8' is True, and against '5 9' is False.
        ''' </summary>
        Private Function PickerContains_Compare(ByVal left As String, ByVal right As String) As Boolean
            Dim listLeft As List(Of Integer) = New List(Of Integer)
            Dim listRight As List(Of Integer) = New List(Of Integer)
            If ((TryConvertStringToIntegerArray(left, " "c, listLeft) AndAlso TryConvertStringToIntegerArray(right, " "c, listRight)) OrElse
                (TryConvertStringToIntegerArray(left, ";"c, listLeft) AndAlso TryConvertStringToIntegerArray(right, ";"c, listRight))) Then
                If listRight.Count = 0 Then Return False
                For Each _value As Integer In listRight
                    If Not listLeft.Contains(_value) Then Return False
                Next
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Appends parsed ids to the given list and reports failure at the first non-integer token;
        ''' empty text also counts as failure. Leading and trailing separators are trimmed first, so
        ''' '1;2;' reads as 1 and 2, while '1;;2' fails on the empty middle token.
        ''' </summary>
        Private Function TryConvertStringToIntegerArray(ByVal value As String, ByVal separator As Char, ByRef list As List(Of Integer)) As Boolean
            If Not String.IsNullOrEmpty(value) Then
                Dim aValues As String() = value.Trim(separator).Split(separator)
                For i As Integer = 0 To aValues.Length - 1
                    Dim _int As Integer
                    If Integer.TryParse(aValues(i), _int) Then
                        list.Add(_int)
                    Else
                        Return False
                    End If
                Next
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Public helper that maps both '.' and ',' to the current culture's decimal separator, so
        ''' Double.Parse accepts either notation. '3.14' becomes '3,14' under a comma culture and
        ''' stays '3.14' under a dot culture. Empty or Nothing input returns an empty string.
        ''' </summary>
        Public Shared Function FixDouble(ByVal doubleValue As String) As String
            If String.IsNullOrEmpty(doubleValue) Then
                Return String.Empty
            End If
            Dim separator As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            ' Each mark is rewritten only when it differs from the culture's separator, so the
            ' native mark is left in place.
            If (Not separator = ".") Then
                While doubleValue.Contains(".")
                    doubleValue = doubleValue.Replace(".", separator)
                End While
            End If
            If (Not separator = ",") Then
                While doubleValue.Contains(",")
                    doubleValue = doubleValue.Replace(",", separator)
                End While
            End If
            Return doubleValue
        End Function

    End Class
End Namespace
