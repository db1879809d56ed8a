' Collects the context for merging one document or file into an Office template: the Document, its
' model File and parent File, and the contact or user record named by a table id and record id.
' Lookups that are costly to build are loaded on first read and then cached, such as the address
' format, the status lists and each form design parsed from its Xaml into a dictionary keyed by
' BaseFieldAlias. A constructor either starts from a document and resolves the record and the
' forms for file, document, parent file, company and person, or starts from a file alone and loads
' only its file form. Both public constructors also set the culture of the current thread. The
' contact design cache is keyed by the last contact type id and node type requested, and is
' rebuilt whenever either changes.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.MetaForms

Namespace Model.Merge
    Partial Public Class OfficeInteraction
        Inherits OfficeInteractionBase

#Region "Customer properties"

        Public standardProperties As String()
        Public standardValues As String()
        Public standardValuesType As MergeValueType()

        Public customProperties As String()
        Public customValues As String()
        Public customValuesType As MergeValueType()

        Public mergeProperties As String()
        Public mergeValues As String()
        Public mergeValuesType As MergeValueType()

#End Region

#Region "Properties"

        Private _Document As Document
        ''' <summary>
        ''' Assigning a new Document after construction does not reset values already derived from
        ''' the old one, such as a cached AddressFormat, the model files or DocumentForm.
        ''' </summary>
        Public Property Document As Document
            Get
                Return _Document
            End Get
            Set(value As Document)
                _Document = value
            End Set
        End Property

        Private _AddressFormat As GartaNia.Fundamentals.Model.AddressBook.AddressFormat
        ''' <summary>
        ''' Loaded on first read from the AddressFormatId of the document's type. With no Document
        ''' the getter returns Nothing. If the load yields Nothing, the next read tries again,
        ''' because nothing is cached yet.
        ''' </summary>
        Public Property AddressFormat As GartaNia.Fundamentals.Model.AddressBook.AddressFormat
            Get
                If _AddressFormat Is Nothing AndAlso Document IsNot Nothing Then
                    _AddressFormat = GartaNia.Fundamentals.Model.AddressBook.AddressFormat.LoadById(Provider, Document.DocumentType(True).AddressFormatId)
                End If
                Return _AddressFormat
            End Get
            Set(value As GartaNia.Fundamentals.Model.AddressBook.AddressFormat)
                _AddressFormat = value
            End Set
        End Property

        Private _ModelFile As File
        Public Property ModelFile As File
            Get
                Return _ModelFile
            End Get
            Set(value As File)
                _ModelFile = value
            End Set
        End Property

        Private _ModelParentFile As File
        ''' <summary>
        ''' Never returns Nothing. It first tries to load the parent of ModelFile. If that fails or
        ''' there is no ModelFile, it creates an empty File with Id 0, so callers must test Id &gt;
        ''' 0 to tell a real parent from this placeholder. Setting Nothing just makes the next read
        ''' rebuild it.
        ''' </summary>
        Public Property ModelParentFile As File
            Get
                If _ModelParentFile Is Nothing AndAlso ModelFile IsNot Nothing Then
                    _ModelParentFile = File.LoadById(Provider, ModelFile.ParentFileId, False, False, True, True, False, False)
                End If
                If _ModelParentFile Is Nothing Then
                    _ModelParentFile = File.Create(Provider)
                    _ModelParentFile.Id = 0
                End If
                Return _ModelParentFile
            End Get
            Set(value As File)
                _ModelParentFile = value
            End Set
        End Property

        Private _TableId As TableId
        Public Property TableId As TableId
            Get
                Return _TableId
            End Get
            Set(value As TableId)
                _TableId = value
            End Set
        End Property

        Private _RecordId As Integer
        Public Property RecordId As Integer
            Get
                Return _RecordId
            End Get
            Set(value As Integer)
                _RecordId = value
            End Set
        End Property

        Private _Address As GartaNia.Fundamentals.Model.Users.Address
        Public Property Address As GartaNia.Fundamentals.Model.Users.Address
            Get
                Return _Address
            End Get
            Set(value As GartaNia.Fundamentals.Model.Users.Address)
                _Address = value
            End Set
        End Property

        Private _EmailAddress As GartaNia.Fundamentals.Model.Users.EmailAddress
        Public Property EmailAddress As GartaNia.Fundamentals.Model.Users.EmailAddress
            Get
                Return _EmailAddress
            End Get
            Set(value As GartaNia.Fundamentals.Model.Users.EmailAddress)
                _EmailAddress = value
            End Set
        End Property

        Private _Phone As GartaNia.Fundamentals.Model.Users.Phone
        Public Property Phone As GartaNia.Fundamentals.Model.Users.Phone
            Get
                Return _Phone
            End Get
            Set(value As GartaNia.Fundamentals.Model.Users.Phone)
                _Phone = value
            End Set
        End Property

        Private _Contact As Object
        Public Property Contact As Object
            Get
                Return _Contact
            End Get
            Set(value As Object)
                _Contact = value
            End Set
        End Property

        Private _ModelContact As GartaNia.Fundamentals.Model.AddressBook.Contact
        Public Property ModelContact As GartaNia.Fundamentals.Model.AddressBook.Contact
            Get
                Return _ModelContact
            End Get
            Set(value As GartaNia.Fundamentals.Model.AddressBook.Contact)
                _ModelContact = value
            End Set
        End Property

        Private _DocumentStatusList As GartaNiaObjectList(Of DocumentStatus)
        ''' <summary>
        ''' Loaded once with every status and kept for later name lookups. FileStatusList below
        ''' follows the same pattern.
        ''' </summary>
        Public Property DocumentStatusList As GartaNiaObjectList(Of DocumentStatus)
            Get
                If _DocumentStatusList Is Nothing Then
                    _DocumentStatusList = DocumentStatus.LoadAll(Provider)
                End If
                Return _DocumentStatusList
            End Get
            Set(value As GartaNiaObjectList(Of DocumentStatus))
                _DocumentStatusList = value
            End Set
        End Property

        Private _FileStatusList As GartaNiaObjectList(Of FileStatus)
        Public Property FileStatusList As GartaNiaObjectList(Of FileStatus)
            Get
                If _FileStatusList Is Nothing Then
                    _FileStatusList = FileStatus.LoadAll(Provider)
                End If
                Return _FileStatusList
            End Get
            Set(value As GartaNiaObjectList(Of FileStatus))
                _FileStatusList = value
            End Set
        End Property

        ''' <summary>
        ''' Default property, so obj(3) calls it. It makes a linear search of DocumentStatusList and
        ''' returns the localized label of the matching status. An unknown id comes back as its own
        ''' digits, for example 42 gives "42", so the result is never Nothing.
        ''' </summary>
        Default Public ReadOnly Property DocumentStatusName(ByVal documentStatusId As Integer) As String
            Get
                For Each status As DocumentStatus In DocumentStatusList
                    If status.DocumentStatusId = documentStatusId Then
                        Return Label.GetLabel(status.Status, Provider)
                    End If
                Next
                Return documentStatusId.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Same lookup as DocumentStatusName over FileStatusList, with the same fallback to the id
        ''' as text when nothing matches.
        ''' </summary>
        Public ReadOnly Property FileStatusName(ByVal fileStatusId As Integer) As String
            Get
                For Each status As FileStatus In FileStatusList
                    If status.FileStatusId = fileStatusId Then
                        Return Label.GetLabel(status.Status, Provider)
                    End If
                Next
                Return fileStatusId.ToString()
            End Get
        End Property

        Private _CreateReportOnProjectMode As Boolean
        Public Property CreateReportOnProjectMode As Boolean
            Get
                Return _CreateReportOnProjectMode
            End Get
            Set(value As Boolean)
                _CreateReportOnProjectMode = value
            End Set
        End Property

        Private _UseMsPropertyPattern As Boolean
        Public Property UseMsPropertyPattern As Boolean
            Get
                Return _UseMsPropertyPattern
            End Get
            Set(value As Boolean)
                _UseMsPropertyPattern = value
            End Set
        End Property

#Region "Forms Design"

        ''' <summary>
        ''' The constructors fill these from the design ids of the file type, the document type, the
        ''' parent file type and the contact type. Any form left Nothing makes its matching
        ''' New...Design property return Nothing.
        ''' </summary>
        Private FileForm As Form
        Private DocumentForm As Form
        Private ParentFileForm As Form
        Private CompanyForm As Form
        Private PersonForm As Form

        Private _NewFileDesign As Designer.TabControl
        ''' <summary>
        ''' Parses FileForm.Xaml only when the form uses the new design, and caches the result. The
        ''' other New...Design properties below work the same way for their own forms.
        ''' </summary>
        Private ReadOnly Property NewFileDesign As Designer.TabControl
            Get
                If FileForm IsNot Nothing AndAlso FileForm.IsNewDesign Then
                    If _NewFileDesign Is Nothing Then
                        _NewFileDesign = Designer.TabControl.FromXmlString(Provider, FileForm.Xaml)
                        Return _NewFileDesign
                    Else
                        Return _NewFileDesign
                    End If
                End If
                Return Nothing
            End Get
        End Property

        Private _NewDocumentDesign As Designer.TabControl
        Private ReadOnly Property NewDocumentDesign As Designer.TabControl
            Get
                If DocumentForm IsNot Nothing AndAlso DocumentForm.IsNewDesign Then
                    If _NewDocumentDesign Is Nothing Then
                        _NewDocumentDesign = Designer.TabControl.FromXmlString(Provider, DocumentForm.Xaml)
                        Return _NewDocumentDesign
                    Else
                        Return _NewDocumentDesign
                    End If
                End If
                Return Nothing
            End Get
        End Property

        Private _NewParentFileDesign As Designer.TabControl
        Private ReadOnly Property NewParentFileDesign As Designer.TabControl
            Get
                If ParentFileForm IsNot Nothing AndAlso ParentFileForm.IsNewDesign Then
                    If _NewParentFileDesign Is Nothing Then
                        _NewParentFileDesign = Designer.TabControl.FromXmlString(Provider, ParentFileForm.Xaml)
                        Return _NewParentFileDesign
                    Else
                        Return _NewParentFileDesign
                    End If
                End If
                Return Nothing
            End Get
        End Property

        Private _NewCompanyDesign As Designer.TabControl
        Private ReadOnly Property NewCompanyDesign As Designer.TabControl
            Get
                If CompanyForm IsNot Nothing AndAlso CompanyForm.IsNewDesign Then
                    If _NewCompanyDesign Is Nothing Then
                        _NewCompanyDesign = Designer.TabControl.FromXmlString(Provider, CompanyForm.Xaml)
                        Return _NewCompanyDesign
                    Else
                        Return _NewCompanyDesign
                    End If
                End If
                Return Nothing
            End Get
        End Property

        Private _NewPersonDesign As Designer.TabControl
        Private ReadOnly Property NewPersonDesign As Designer.TabControl
            Get
                If PersonForm IsNot Nothing AndAlso PersonForm.IsNewDesign Then
                    If _NewPersonDesign Is Nothing Then
                        _NewPersonDesign = Designer.TabControl.FromXmlString(Provider, PersonForm.Xaml)
                        Return _NewPersonDesign
                    Else
                        Return _NewPersonDesign
                    End If
                End If
                Return Nothing
            End Get
        End Property

        Private _NewFileDesignCollection As Dictionary(Of String, Designer.XamlControl)
        ''' <summary>
        ''' Maps BaseFieldAlias to its control across all tabs. Controls with a null or empty alias
        ''' are skipped, and when two controls share an alias the first one found wins. It is built
        ''' once and is never Nothing: with no new design it stays an empty dictionary for the rest
        ''' of the object's life.
        ''' </summary>
        Protected ReadOnly Property NewFileDesignCollection As Dictionary(Of String, Designer.XamlControl)
            Get
                If _NewFileDesignCollection Is Nothing Then
                    _NewFileDesignCollection = New Dictionary(Of String, Designer.XamlControl)
                    If NewFileDesign IsNot Nothing Then
                        For Each item As Designer.TabItem In NewFileDesign.Items
                            For Each control As Designer.XamlControl In item.Controls
                                If Not String.IsNullOrEmpty(control.BaseFieldAlias) AndAlso Not _NewFileDesignCollection.ContainsKey(control.BaseFieldAlias) Then
                                    _NewFileDesignCollection.Add(control.BaseFieldAlias, control)
                                End If
                            Next
                        Next
                    End If
                End If
                Return _NewFileDesignCollection
            End Get
        End Property

        Private _NewDocumentDesignCollection As Dictionary(Of String, Designer.XamlControl)
        ''' <summary>
        ''' Same construction as NewFileDesignCollection, applied to the document design.
        ''' </summary>
        Protected ReadOnly Property NewDocumentDesignCollection As Dictionary(Of String, Designer.XamlControl)
            Get
                If _NewDocumentDesignCollection Is Nothing Then
                    _NewDocumentDesignCollection = New Dictionary(Of String, Designer.XamlControl)
                    If NewDocumentDesign IsNot Nothing Then
                        For Each item As Designer.TabItem In NewDocumentDesign.Items
                            For Each control As Designer.XamlControl In item.Controls
                                If Not String.IsNullOrEmpty(control.BaseFieldAlias) AndAlso Not _NewDocumentDesignCollection.ContainsKey(control.BaseFieldAlias) Then
                                    _NewDocumentDesignCollection.Add(control.BaseFieldAlias, control)
                                End If
                            Next
                        Next
                    End If
                End If
                Return _NewDocumentDesignCollection
            End Get
        End Property

        Private _NewCompanyDesignCollection As Dictionary(Of String, Designer.XamlControl)
        ''' <summary>
        ''' Same construction, applied to the company design, which the constructor loads only for a
        ''' CompanyId record.
        ''' </summary>
        Protected ReadOnly Property NewCompanyDesignCollection As Dictionary(Of String, Designer.XamlControl)
            Get
                If _NewCompanyDesignCollection Is Nothing Then
                    _NewCompanyDesignCollection = New Dictionary(Of String, Designer.XamlControl)
                    If NewCompanyDesign IsNot Nothing Then
                        For Each item As Designer.TabItem In NewCompanyDesign.Items
                            For Each control As Designer.XamlControl In item.Controls
                                If Not String.IsNullOrEmpty(control.BaseFieldAlias) AndAlso Not _NewCompanyDesignCollection.ContainsKey(control.BaseFieldAlias) Then
                                    _NewCompanyDesignCollection.Add(control.BaseFieldAlias, control)
                                End If
                            Next
                        Next
                    End If
                End If
                Return _NewCompanyDesignCollection
            End Get
        End Property

        Private _NewPersonDesignCollection As Dictionary(Of String, Designer.XamlControl)
        ''' <summary>
        ''' Same construction, applied to the person design, which the constructor loads only for a
        ''' ContactId record.
        ''' </summary>
        Protected ReadOnly Property NewPersonDesignCollection As Dictionary(Of String, Designer.XamlControl)
            Get
                If _NewPersonDesignCollection Is Nothing Then
                    _NewPersonDesignCollection = New Dictionary(Of String, Designer.XamlControl)
                    If NewPersonDesign IsNot Nothing Then
                        For Each item As Designer.TabItem In NewPersonDesign.Items
                            For Each control As Designer.XamlControl In item.Controls
                                If Not String.IsNullOrEmpty(control.BaseFieldAlias) AndAlso Not _NewPersonDesignCollection.ContainsKey(control.BaseFieldAlias) Then
                                    _NewPersonDesignCollection.Add(control.BaseFieldAlias, control)
                                End If
                            Next
                        Next
                    End If
                End If
                Return _NewPersonDesignCollection
            End Get
        End Property

        Private _NewParentFileDesignCollection As Dictionary(Of String, Designer.XamlControl) = Nothing
        Private ReadOnly Property NewParentFileDesignCollection As Dictionary(Of String, Designer.XamlControl)
            Get
                ' Requires ModelFile to be set, since ParentFileId is read without a null check.
                ' The placeholder parent with Id 0 is screened out by ParentFileId > 0. It loads
                ' the form from the parent's file type rather than using ParentFileForm, and it
                ' returns Nothing, with nothing cached, whenever a condition fails.
                If _NewParentFileDesignCollection Is Nothing AndAlso ModelFile.ParentFileId > 0 AndAlso ModelParentFile IsNot Nothing AndAlso ModelParentFile.FileType IsNot Nothing Then
                    Dim parentForm = Form.LoadById(Provider, ModelParentFile.FileType.DesignId)
                    If parentForm IsNot Nothing AndAlso parentForm.IsNewDesign Then
                        Dim parentFileDesign = Designer.TabControl.FromXmlString(Provider, parentForm.Xaml)
                        If parentFileDesign IsNot Nothing Then

                            _NewParentFileDesignCollection = New Dictionary(Of String, Designer.XamlControl)
                            For Each item As Designer.TabItem In parentFileDesign.Items
                                For Each control As Designer.XamlControl In item.Controls
                                    ' There is no ContainsKey check here, so a design in which two
                                    ' controls share an alias makes Dictionary.Add throw
                                    ' ArgumentException.
                                    If Not String.IsNullOrEmpty(control.BaseFieldAlias) Then
                                        _NewParentFileDesignCollection.Add(control.BaseFieldAlias, control)
                                    End If
                                Next
                            Next

                        End If
                    End If
                End If
                Return _NewParentFileDesignCollection
            End Get
        End Property

        Private _UserDesignCollection As Dictionary(Of String, Designer.XamlControl) = Nothing
        ''' <summary>
        ''' Built from the current user's Standard form. It stays Nothing, and is attempted again on
        ''' each read, while that form is missing, is not a new design, or fails to parse.
        ''' </summary>
        Private ReadOnly Property UserDesignCollection As Dictionary(Of String, Designer.XamlControl)
            Get
                If _UserDesignCollection Is Nothing Then
                    Dim userForm = Form.LoadUserForm(Provider, Enums.Designer.FormKind.Standard)
                    If userForm IsNot Nothing AndAlso userForm.IsNewDesign Then
                        Dim parentFileDesign = Designer.TabControl.FromXmlString(Provider, userForm.Xaml)
                        If parentFileDesign IsNot Nothing Then

                            _UserDesignCollection = New Dictionary(Of String, Designer.XamlControl)
                            For Each item As Designer.TabItem In parentFileDesign.Items
                                For Each control As Designer.XamlControl In item.Controls
                                    If Not String.IsNullOrEmpty(control.BaseFieldAlias) Then
                                        _UserDesignCollection.Add(control.BaseFieldAlias, control)
                                    End If
                                Next
                            Next

                        End If
                    End If
                End If
                Return _UserDesignCollection
            End Get
        End Property

        Private _ContactForm As GartaNia.Fundamentals.Model.MetaForms.Form
        ''' <summary>
        ''' Only one form is cached, whatever the arguments. Once _ContactForm is set, later reads
        ''' return it even for a different contact type or node type, until ContactDesignCollection
        ''' clears it.
        ''' </summary>
        Public Property ContactForm(ByVal contactTypeId As Integer, ByVal nodeType As NodeType) As Form
            Get
                If _ContactForm Is Nothing Then
                    Dim contactTypeItem = AddressBook.ContactType.LoadById(Provider, contactTypeId)
                    ' Only Company and Person produce a form. Any other node type leaves the cache
                    ' Nothing.
                    Select Case nodeType
                        Case NodeType.Company
                            _ContactForm = ContactDesignCollectionCache.ContactForm(contactTypeItem.ContactTypeId, NodeType.Company, contactTypeItem)
                        Case NodeType.Person
                            _ContactForm = ContactDesignCollectionCache.ContactForm(contactTypeItem.ContactTypeId, NodeType.Person, contactTypeItem)
                    End Select
                End If
                Return _ContactForm
            End Get
            Set(value As Form)
                _ContactForm = value
            End Set
        End Property

        Private _ContactTypeId As Integer
        Private _ContactNodeType As NodeType
        Private _ContactDesignCollection As Dictionary(Of String, Designer.XamlControl)
        ''' <summary>
        ''' Caches the design of a single contact form. A call with a different contact type id or
        ''' node type first clears both the form and the dictionary, so alternating between two
        ''' contact types parses the Xaml again on every switch.
        ''' </summary>
        Private ReadOnly Property ContactDesignCollection(ByVal contactTypeId As Integer, ByVal nodeType As NodeType) As Dictionary(Of String, Designer.XamlControl)
            Get
                If contactTypeId <> _ContactTypeId OrElse nodeType <> _ContactNodeType Then
                    _ContactTypeId = contactTypeId
                    _ContactNodeType = nodeType
                    _ContactForm = Nothing
                    _ContactDesignCollection = Nothing
                End If
                ' Returns Nothing when the form is missing or does not use the new design. It
                ' returns an empty dictionary when the Xaml does not parse.
                If ContactForm(contactTypeId, nodeType) IsNot Nothing AndAlso ContactForm(contactTypeId, nodeType).IsNewDesign Then
                    If _ContactDesignCollection Is Nothing Then
                        _ContactDesignCollection = New Dictionary(Of String, Designer.XamlControl)
                        Dim contactDesign = Designer.TabControl.FromXmlString(Provider, ContactForm(contactTypeId, nodeType).Xaml)
                        If contactDesign IsNot Nothing Then
                            For Each item As Designer.TabItem In contactDesign.Items
                                For Each control As Designer.XamlControl In item.Controls
                                    ' There is no duplicate check, so two controls with the same
                                    ' alias make Add throw ArgumentException.
                                    If Not String.IsNullOrEmpty(control.BaseFieldAlias) Then
                                        _ContactDesignCollection.Add(control.BaseFieldAlias, control)
                                    End If
                                Next
                            Next
                        End If
                    End If
                    Return _ContactDesignCollection
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Falls back to Word when there is no Document, as with the file-only constructor.
        ''' </summary>
        Protected Overrides ReadOnly Property DocumentMergeFormat As MergeFormat
            Get
                If Document IsNot Nothing Then
                    Return Document.MergeFormat
                Else
                    Return MergeFormat.Word
                End If
            End Get
        End Property

#End Region

#End Region

#Region "Constructor and destructor"

        ''' <summary>
        ''' Shared setup for the document constructor. The model file is loaded only when the
        ''' document points to a file id above 0, and the parent file only when that load succeeds.
        ''' </summary>
        Private Sub New(ByVal provider As Provider, ByVal document As Document, ByVal createReportOnProjectMode As Boolean, ByVal useMsPropertyPattern As Boolean)
            MyBase.New(provider)
            Me.Document = document
            Me.CreateReportOnProjectMode = createReportOnProjectMode
            Me.UseMsPropertyPattern = useMsPropertyPattern
            If _Document IsNot Nothing Then
                If _Document.FileId > 0 Then
                    _ModelFile = File.LoadById(Me.Provider, _Document.FileId, False, False, True, True, False, False)
                    If _ModelFile IsNot Nothing Then
                        ' A ParentFileId with no matching file leaves this Nothing. The
                        ' ModelParentFile getter then supplies the Id 0 placeholder.
                        _ModelParentFile = File.LoadById(Me.Provider, _ModelFile.ParentFileId, False, False, True, True, False, False)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Resolves the record named by tableId and recordid, then loads each form whose source is
        ''' available. The forms are loaded after Contact is set because the company and person
        ''' forms come from its contact type.
        ''' </summary>
        Public Sub New(ByVal provider As Provider, ByVal document As Document, ByVal tableId As TableId, ByVal recordid As Integer, ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer, cultureName As String, ByVal createReportOnProjectMode As Boolean, ByVal useMsPropertyPattern As Boolean)
            Me.New(provider, document, createReportOnProjectMode, useMsPropertyPattern)
            Me.TableId = tableId
            Me.RecordId = recordid
            Me.LocalOffsetHoursSummer = localOffsetHoursSummer
            Me.LocalOffsetHoursWinter = localOffsetHoursWinter
            ' Changes the culture of the calling thread, not just of this object, and the change
            ' lasts after construction. An unknown or null cultureName throws from CultureInfo.
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(cultureName)

            ' ContactId and CompanyId both load through Provider.Contact, and UserId loads through
            ' Provider.User. Any table id not listed throws with a localized message.
            Select Case tableId
                Case Enums.TableId.ContactId
                    Contact = Me.Provider.Contact.LoadById(recordid, False, False, False)
                Case Enums.TableId.CompanyId
                    Contact = Me.Provider.Contact.LoadById(recordid, False, False, False)
                Case Enums.TableId.UserId
                    Contact = Me.Provider.User.LoadById(recordid, False, False)
                ' Document and Other records have no contact, so Contact stays Nothing and no
                ' company or person form is loaded.
                Case Enums.TableId.DocumentId, Enums.TableId.OtherId

                Case Else
                    Throw New Exception(Label.GetLabel("@General_FunctionNotYetImplemented"))
            End Select

            If _ModelFile IsNot Nothing Then
                ' Assumes the model file has a FileType. This is reached only when the document's
                ' file was loaded.
                Me.FileForm = GartaNia.Fundamentals.Model.MetaForms.Form.LoadById(Me.Provider, _ModelFile.FileType.DesignId)
            End If

            If _Document IsNot Nothing Then
                Me.DocumentForm = GartaNia.Fundamentals.Model.MetaForms.Form.LoadById(Me.Provider, _Document.DocumentType(True).DesignId)
            End If

            ' Reading ModelParentFile here creates the Id 0 placeholder when needed. The Id > 0
            ' test then skips loading a form for it.
            If ModelParentFile IsNot Nothing AndAlso ModelParentFile.Id > 0 Then
                Me.ParentFileForm = GartaNia.Fundamentals.Model.MetaForms.Form.LoadById(Me.Provider, ModelParentFile.FileType.DesignId)
            End If

            If Contact IsNot Nothing Then
                If tableId = Enums.TableId.CompanyId Then
                    ' The DirectCast requires the loaded record to be an AddressBook.Contact, and
                    ' throws InvalidCastException otherwise. A UserId record never reaches this
                    ' branch.
                    Me.CompanyForm = GartaNia.Fundamentals.Model.MetaForms.Form.LoadById(provider, DirectCast(Contact, GartaNia.Fundamentals.Model.AddressBook.Contact).ContactType.CompanyDesignId)
                ElseIf tableId = Enums.TableId.ContactId Then
                    Me.PersonForm = GartaNia.Fundamentals.Model.MetaForms.Form.LoadById(provider, DirectCast(Contact, GartaNia.Fundamentals.Model.AddressBook.Contact).ContactType.PersonDesignId)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds a file-only context with no Document, TableId Other and RecordId -1. Only
        ''' FileForm is loaded, so the document, parent, company and person design collections stay
        ''' empty.
        ''' </summary>
        Public Sub New(ByVal provider As Provider, ByVal file As File, ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer, cultureName As String, ByVal createReportOnProjectMode As Boolean, ByVal useMsPropertyPattern As Boolean)
            MyBase.New(provider)
            _ModelFile = file
            ' The file must not be Nothing, because its ParentFileId is read at once. Unlike the
            ' document path, the parent is loaded without first checking the id.
            _ModelParentFile = Model.File.LoadById(Me.Provider, _ModelFile.ParentFileId, False, False, True, True, False, False)
            Me.Document = Nothing
            Me.TableId = Enums.TableId.OtherId
            Me.RecordId = -1
            Me.LocalOffsetHoursSummer = localOffsetHoursSummer
            Me.LocalOffsetHoursWinter = localOffsetHoursWinter
            Me.CreateReportOnProjectMode = createReportOnProjectMode
            Me.UseMsPropertyPattern = useMsPropertyPattern
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(cultureName)
            FileForm = GartaNia.Fundamentals.Model.MetaForms.Form.LoadById(Me.Provider, _ModelFile.FileType.DesignId)
        End Sub

#End Region

    End Class
End Namespace
