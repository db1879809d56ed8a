' Represents one configured document type: its ids for design, menus, address format and property
' profile, naming patterns, status settings, direction, usage and accessibility. Shared methods
' check that a provider was passed and then hand the work to provider.DocumentType. A few of them
' also filter the loaded list by accessibility and usage. The property profile is loaded on demand
' through Provider and cached, and both of its setters keep the cached object in step with
' _PropertyProfileId. ToXml writes every setting as an attribute, and FromXml reads them back.
' Most attributes are optional on input, so settings missing from older XML keep their defaults.
Imports GartaNia.Fundamentals.Enums

Namespace Model

    Public Class DocumentType
        Inherits GartaNiaObject

        Public Property DocumentTypeId As Int32


        ''' <summary>
        ''' Backing id for the property profile. The setter drops the cached profile only when the
        ''' id really changes. Setting 3 then 5 forces a reload on the next read, while setting 5
        ''' again keeps the cache.
        ''' </summary>
        Private _PropertyProfileId As Int32
        Public Property PropertyProfileId As Int32
            Get
                Return _PropertyProfileId
            End Get
            Set(value As Int32)
                If value <> _PropertyProfileId Then _PropertyProfile = Nothing
                _PropertyProfileId = value
            End Set
        End Property

        Public Property DesignId As Integer

        Private _PropertyProfile As MicrosoftOfficeProperty.PropertyProfile
        Public Property PropertyProfile As MicrosoftOfficeProperty.PropertyProfile
            Get
                ' Lazy load on first read. If LoadById returns Nothing, nothing is cached, so
                ' every later read calls LoadById again.
                If _PropertyProfile Is Nothing Then _PropertyProfile = Provider.PropertyProfile.LoadById(_PropertyProfileId)
                Return _PropertyProfile
            End Get
            Set(value As MicrosoftOfficeProperty.PropertyProfile)
                ' Keeps the id in step with the assigned object. Assigning Nothing resets the id
                ' to 0 and clears the cache, so the next read loads by id 0.
                If value Is Nothing Then
                    _PropertyProfileId = 0
                Else
                    _PropertyProfileId = value.PropertyProfileId
                End If
                _PropertyProfile = value
            End Set
        End Property

        Public Const NameMaxLength As Int32 = 255
        Public Property Name As String

        Public Property AddressFormatId As Integer

        Public Property ContextMenuId As Integer

        ''' <summary>Disable including property profile and conditional
        ''' picklist information from the document registration steps to
        ''' the merge fields collection.</summary>
        Public Property DisableMerge As Boolean

        Public Property PropertiesMenuId As Integer

        Public Property RibbonMenuId As Integer

        ''' <summary>
        ''' Starts as an empty string rather than Nothing, so ToXml writes an empty attribute for a
        ''' type that never set a format.
        ''' </summary>
        Public Property DefaultNameFormat As String = String.Empty

        Public Property HasPermission As Boolean

        Public Property EnableExcelReferences As Boolean

        Public Property IsStatusesEnabled As Boolean = False

        Public Property DefaultStatus As Integer

        Private _RelatedStatuses As GartaNiaObjectList(Of DocumentStatus)
        Public Property RelatedStatuses As GartaNiaObjectList(Of DocumentStatus)
            Get
                ' Creates an empty list on first read, so this getter never returns Nothing, even
                ' after the setter was given Nothing. ToXml reads the backing field instead, so
                ' that it does not create a list just to write it.
                If _RelatedStatuses Is Nothing Then _RelatedStatuses = New GartaNiaObjectList(Of DocumentStatus)
                Return _RelatedStatuses
            End Get
            Set(value As GartaNiaObjectList(Of DocumentStatus))
                _RelatedStatuses = value
            End Set
        End Property

        Public Shared ReadOnly Property DefaultDocumentTypeIdForDailyMail() As Integer
            Get
                ' Returns -1 when no shared settings provider exists. Otherwise it converts the
                ' user-level value of the daily-mail setting with CInt.
                If Settings.SharedProvider Is Nothing Then Return -1
                Return CInt(Settings.AllSettings(Setting.SettingEnum.DefaultDocumentTypeForDailyMail).Value(Setting.TypeSetting.UserSetting))
            End Get

        End Property

        Public Property DesignName As String

        Public Property DocumentNameCreatePattern As String = ""

        Public Property DocumentExportNamePattern As String = ""

        ''' <summary>
        ''' This default is also what FromXml leaves in place when the onDocumentImport attribute is
        ''' absent.
        ''' </summary>
        Public Property OnDocumentImport As OnDocumentImport = OnDocumentImport.UseDocumentTitleField

        Public Property DefaultDocumentDirection As Enums.DocumentDirection

        Public Property IsDocumentDirectionMandatory As Boolean

        Public Property DocumentTypeUsage As DocumentTypeUsage = DocumentTypeUsage.General

        Public Property CheckInDesignId As Integer

        Public Property DocumentTypeAccessibility As DocumentTypeAccessibility = DocumentTypeAccessibility.RegularDocuments

        Public Property SigningMessageId As Integer

#Region "Static Methods"

        ''' <summary>Creates a new instance of the <see cref="DocumentType"/> class, suitable to be saved in the database.</summary>
        Public Shared Function Create(provider As Provider) As DocumentType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Goes through the Friend constructor. Code outside this assembly gets instances only
            ' from here, FromXml or the provider loads.
            Return New DocumentType(provider)
        End Function

        ''' <summary>Creates a dummy document type (name: none). Use this function when used without the application context.</summary>
        Public Shared Function CreateDummyDocumentType(provider As Provider) As DocumentType
            Dim dummyDocumentType = DocumentType.Create(provider)
            ' The id -1 keeps the dummy out of the id-based paths: LoadById returns Nothing for
            ' it, and Delete rejects it.
            dummyDocumentType.DocumentTypeId = -1
            dummyDocumentType.Name = Label.GetLabel("@custom_none")
            Return dummyDocumentType
        End Function


        Public Shared Function LoadWithMailList(provider As Provider) As GartaNiaObjectList(Of DocumentType)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.DocumentType.LoadWithMailList()

        End Function

        Public Shared Function LoadWithDailyMail(provider As Provider) As GartaNiaObjectList(Of DocumentType)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.DocumentType.LoadWithDailyMail()

        End Function

        Public Shared Function LoadById(provider As Provider, documentTypeId As Int32) As DocumentType

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' Ids of zero or below return Nothing without querying the provider, so an unsaved
            ' type with the default id 0 is never looked up.
            Return If(documentTypeId <= 0, Nothing, provider.DocumentType.LoadByDocumentTypeId(documentTypeId, True))
        End Function

        Public Shared Function LoadAgendaItemType(provider As Provider) As DocumentType

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.DocumentType.LoadAgendaItemType()
        End Function

        Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of DocumentType)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.DocumentType.LoadAll

        End Function

        Public Shared Function LoadAllGeneral(provider As Provider, Optional accessibility As DocumentTypeAccessibility = DocumentTypeAccessibility.Any) As GartaNiaObjectList(Of DocumentType)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim alldocumentTypes As GartaNiaObjectList(Of DocumentType) = provider.DocumentType.LoadAll
            ' When the provider returns Nothing, that Nothing is passed straight back to the
            ' caller rather than an empty list.
            If Not alldocumentTypes Is Nothing Then
                Dim selection = New GartaNiaObjectList(Of DocumentType)
                ' A type passes when the filter is Any, or when it is marked All, or when it
                ' equals the requested accessibility. The double negative reads as plain equality.
                ' It must also have General usage. For a RegularDocuments filter, a General type
                ' marked RegularDocuments or All is kept, while a type marked
                ' DocumentRegistrations, or any non-General type, is dropped.
                selection.AddRange(From x In alldocumentTypes Where (accessibility = DocumentTypeAccessibility.Any OrElse x.DocumentTypeAccessibility = DocumentTypeAccessibility.All OrElse Not x.DocumentTypeAccessibility <> accessibility) AndAlso x.DocumentTypeUsage = DocumentTypeUsage.General)
                Return selection
            Else
                Return alldocumentTypes
            End If


        End Function

        Public Shared Function LoadAllForArchiving(provider As Provider) As GartaNiaObjectList(Of DocumentType)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.DocumentType.LoadAllForArchiving
        End Function

        Public Shared Function LoadAllAllowed(provider As Provider,
                                              Optional accessibility As DocumentTypeAccessibility = DocumentTypeAccessibility.Any,
                                              Optional loadDocumentStatuses As Boolean = True,
                                              Optional fileType As FileType = Nothing) As GartaNiaObjectList(Of DocumentType)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' The file-type path is taken only when three things hold: a file type is given, the
            ' request is for registrations or All, and that file type limits its registration
            ' types. The list is loaded with the permission check switched on, and
            ' loadDocumentStatuses is not passed along.
            If fileType IsNot Nothing AndAlso (accessibility = DocumentTypeAccessibility.DocumentRegistrations OrElse accessibility = DocumentTypeAccessibility.All) AndAlso fileType.IsDocumentRegistrationTypeLimited Then
                Dim documentTypes = LoadDocumentRegistrationTypesByFileTypeId(provider, fileType.FileTypeId, True)
                ' A Nothing or empty restricted list does not end the search; control falls
                ' through to the general load below.
                If documentTypes IsNot Nothing AndAlso documentTypes.Any Then
                    ' For All, only types that are themselves marked All are kept from the
                    ' restricted list. For DocumentRegistrations the restricted list is returned
                    ' unchanged.
                    If accessibility = DocumentTypeAccessibility.All Then
                        Dim selection = New GartaNiaObjectList(Of DocumentType)
                        selection.AddRange(From x In documentTypes Where x.DocumentTypeAccessibility = DocumentTypeAccessibility.All)
                        Return selection
                    Else
                        Return documentTypes
                    End If

                End If

            End If

            Dim allDocumentTypes As GartaNiaObjectList(Of DocumentType) = provider.DocumentType.LoadAllAllowed(loadDocumentStatuses)
            ' With Any the provider's list is returned as loaded, with no filtering.
            If accessibility = DocumentTypeAccessibility.Any Then
                Return allDocumentTypes
            Else

                Dim selection = New GartaNiaObjectList(Of DocumentType)
                ' Types marked All appear under every filter. A DocumentRegistrations request
                ' returns registration types plus All types, but no regular ones.
                selection.AddRange(From x In allDocumentTypes Where x.DocumentTypeAccessibility = DocumentTypeAccessibility.All OrElse x.DocumentTypeAccessibility = accessibility)
                Return selection


            End If

        End Function

#End Region

        Public Shared Function InUse(provider As Provider, documentTypeId As Int32) As Boolean

            If provider Is Nothing Then Throw New ArgumentNullException("provider")


            ' Passes the id to the provider without checking it, unlike Delete, which rejects ids
            ' of zero or below.
            Return provider.DocumentType.InUse(documentTypeId)


        End Function

        Public Sub Delete()
            ' Uses the instance's own id, so a type that was never saved fails the range check in
            ' the shared Delete.
            Delete(Provider, DocumentTypeId)
        End Sub

        Public Shared Sub Delete(provider As Provider, documentTypeId As Int32)

            ' The id is checked before the provider, so a bad id raises
            ' ArgumentOutOfRangeException even when provider is also Nothing.
            If documentTypeId <= 0 Then Throw New ArgumentOutOfRangeException("DocumentTypeId", "DocumentTypeId must be greater than 0.")
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            provider.DocumentType.Delete(documentTypeId)
        End Sub

        Public Shared Function Save(provider As Provider, documentType As DocumentType) As Integer

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' Returns the provider's id but does not assign it to the passed object here, unlike
            ' the instance Save below.
            Return provider.DocumentType.Save(documentType)
        End Function

        Public Sub Save()
            ' Stores the id returned by the provider, so after the first save the instance carries
            ' the id later calls need, such as Delete.
            _DocumentTypeId = Provider.DocumentType.Save(Me)
        End Sub


        Public Shared Function CheckName(provider As Provider, id As Integer, name As String) As Boolean

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.DocumentType.CheckName(id, name)

        End Function

        Public Shared Function ArePermissionsAllowed() As Boolean

            ' Only the value No turns permissions off. Every other setting value, including one
            ' this Select does not list, returns True.
            Select Case Settings.AllSettings(Setting.SettingEnum.MaintainNamedPermissions).Value(Setting.TypeSetting.UserSetting)
                Case Setting.SettingDropDownItemNew.No
                    Return False
                Case Else
                    Return True
            End Select
        End Function

        Public Shared Function GetAllDocumentTypeAccessibilityOptions() As GartaNiaObjectList(Of ComboBoxItem(Of DocumentTypeAccessibility))
            ' Offers three options in this order, for picking a type's own accessibility. Any,
            ' which only the load filters use, is not offered.
            Return New GartaNiaObjectList(Of ComboBoxItem(Of DocumentTypeAccessibility)) From {
                New ComboBoxItem(Of DocumentTypeAccessibility)(DocumentTypeAccessibility.RegularDocuments, EnumValueToLabel.EnumValueToString(DocumentTypeAccessibility.RegularDocuments)),
                New ComboBoxItem(Of DocumentTypeAccessibility)(DocumentTypeAccessibility.DocumentRegistrations, EnumValueToLabel.EnumValueToString(DocumentTypeAccessibility.DocumentRegistrations)),
                New ComboBoxItem(Of DocumentTypeAccessibility)(DocumentTypeAccessibility.All, EnumValueToLabel.EnumValueToString(DocumentTypeAccessibility.All))
            }
        End Function

        Private Shared Function GetSortIdForDocumentTypeAccessibilityOptions(documentTypeAccessibility As DocumentTypeAccessibility) As Integer
            ' All gets 9 so it sorts after the two specific options. Any other value, Any
            ' included, reaches End Function and yields the Integer default 0, the same as
            ' RegularDocuments.
            Select Case documentTypeAccessibility
                Case DocumentTypeAccessibility.All
                    Return 9
                Case DocumentTypeAccessibility.RegularDocuments
                    Return 0
                Case DocumentTypeAccessibility.DocumentRegistrations
                    Return 1
            End Select
        End Function

#Region "Creating XML"

        Public Shared Function LoadDocumentRegistrationTypesByFileTypeId(provider As Provider, fileTypeId As Integer, checkPermission As Boolean) As GartaNiaObjectList(Of DocumentType)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.DocumentType.LoadDocumentRegistrationTypesByFileTypeId(fileTypeId, checkPermission)
        End Function

        Public Shared Function GetDocumentRegistrationTypes(provider As Provider, file As File) As GartaNiaObjectList(Of DocumentType)
            ' The Nothing is cast to FileType so the call picks the FileType overload; a bare
            ' Nothing would match both overloads.
            If file Is Nothing Then Return GetDocumentRegistrationTypes(provider, CType(Nothing, FileType))
            Return GetDocumentRegistrationTypes(provider, file.FileType)
        End Function

        Public Shared Function GetDocumentRegistrationTypes(provider As Provider, fileType As FileType) As GartaNiaObjectList(Of DocumentType)
            ' With a Nothing fileType the null-conditional gives a Boolean? with no value, which
            ' If treats as False, so the else branch runs.
            If fileType?.IsDocumentRegistrationTypeLimited Then
                Return LoadDocumentRegistrationTypesByFileTypeId(provider, fileType.FileTypeId, True)
            Else
                ' No file type is passed here, so LoadAllAllowed skips its file-type path and
                ' returns registration types plus types marked All.
                Return LoadAllAllowed(provider, DocumentTypeAccessibility.DocumentRegistrations)
            End If
        End Function

#End Region

        Public Overrides Function ToString() As String
            ' Returns Name as is, which is Nothing until a name is set or loaded.
            Return Me.Name
        End Function

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        'creating xml
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

            ' The base class creates the element. Every setting below becomes an attribute on it.
            Dim currentElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "documentTypeId", Me.DocumentTypeId)
            SetAttribute(currentElement, "propertyProfileId", Me.PropertyProfileId)
            SetAttribute(currentElement, "name", Me.Name)
            SetAttribute(currentElement, "designId", Me.DesignId)
            SetAttribute(currentElement, "addressFormatId", Me.AddressFormatId)
            SetAttribute(currentElement, "contextMenuId", Me.ContextMenuId)
            SetAttribute(currentElement, "propertiesMenuId", Me.PropertiesMenuId)
            SetAttribute(currentElement, "ribbonMenuId", Me.RibbonMenuId)
            SetAttribute(currentElement, "defaultNameFormat", Me.DefaultNameFormat)
            SetAttribute(currentElement, "disableMerge", Me.DisableMerge)
            SetAttribute(currentElement, "hasPermission", Me.HasPermission)
            SetAttribute(currentElement, "enableExcelReferences", Me.EnableExcelReferences)
            SetAttribute(currentElement, "isStatusesEnabled", Me.IsStatusesEnabled)
            SetAttribute(currentElement, "defaultStatus", Me.DefaultStatus)
            SetAttribute(currentElement, "designName", Me.DesignName)

            ' Written as a child structure named relatedStatuses, and only when the list has been
            ' created or assigned. An unread list produces no element.
            If _RelatedStatuses IsNot Nothing Then Me._RelatedStatuses.ToXml(currentElement, "relatedStatuses")

            SetAttribute(currentElement, "documentNameCreatePattern", DocumentNameCreatePattern)
            SetAttribute(currentElement, "documentExportNamePattern", DocumentExportNamePattern)

            ' Enums are written as their integer values; FromXml turns them back with CType.
            SetAttribute(currentElement, "onDocumentImport", CInt(OnDocumentImport))


            SetAttribute(currentElement, "defaultDocumentDirection", CInt(DefaultDocumentDirection))
            SetAttribute(currentElement, "isDocumentDirectionMandatory", IsDocumentDirectionMandatory)
            SetAttribute(currentElement, "documentTypeUsage", CInt(DocumentTypeUsage))
            SetAttribute(currentElement, "checkInDesignId", CheckInDesignId)
            SetAttribute(currentElement, "documentTypeAccessibility", CInt(DocumentTypeAccessibility))

            SetAttribute(currentElement, "signingMessageId", SigningMessageId)

            Return currentElement

        End Function

        Protected Overrides Function ToUserFriendlyXmlVersion1_0(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Return ToXml(parentElement)
        End Function

        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DocumentType

            ' The element's tag must be exactly the class name DocumentType. Any other tag throws
            ' ArgumentException before anything is read.
            If Not currentElement.Name = GetType(DocumentType).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DocumentType).Name, currentElement.Name))

            Dim documentType As New DocumentType(provider)

            ' These five attributes are read without a presence check, unlike the ones that
            ' follow, so XML lacking them relies on whatever GetInteger and GetString do for a
            ' missing attribute.
            documentType.DocumentTypeId = GetInteger(currentElement, "documentTypeId")
            ' The instance is new and no profile is cached yet, so this setter only stores the id;
            ' the profile loads lazily later.
            documentType.PropertyProfileId = GetInteger(currentElement, "propertyProfileId")
            documentType.Name = GetString(currentElement, "name")
            documentType.DesignId = GetInteger(currentElement, "designId")
            documentType.AddressFormatId = GetInteger(currentElement, "addressFormatId")
            ' Optional attributes: when one is absent the property keeps its declared default, so
            ' XML written before a setting existed still loads.
            If currentElement.Attributes("contextMenuId") IsNot Nothing Then documentType.ContextMenuId = GetInteger(currentElement, "contextMenuId")
            If currentElement.Attributes("propertiesMenuId") IsNot Nothing Then documentType.PropertiesMenuId = GetInteger(currentElement, "propertiesMenuId")
            If currentElement.Attributes("ribbonMenuId") IsNot Nothing Then documentType.RibbonMenuId = GetInteger(currentElement, "ribbonMenuId")
            If currentElement.Attributes("defaultNameFormat") IsNot Nothing Then documentType.DefaultNameFormat = GetString(currentElement, "defaultNameFormat")
            If currentElement.Attributes("disableMerge") IsNot Nothing Then documentType.DisableMerge = GetBoolean(currentElement, "disableMerge")
            If currentElement.Attributes("hasPermission") IsNot Nothing Then documentType.HasPermission = GetBoolean(currentElement, "hasPermission")
            If currentElement.Attributes("enableExcelReferences") IsNot Nothing Then documentType.EnableExcelReferences = GetBoolean(currentElement, "enableExcelReferences")
            If currentElement.Attributes("isStatusesEnabled") IsNot Nothing Then documentType.IsStatusesEnabled = GetBoolean(currentElement, "isStatusesEnabled")
            If currentElement.Attributes("defaultStatus") IsNot Nothing Then documentType.DefaultStatus = GetInteger(currentElement, "defaultStatus")
            If currentElement.Attributes("designName") IsNot Nothing Then documentType.DesignName = GetString(currentElement, "designName")
            ' Dereferences provider to reach DocumentStatus, so unlike Create this needs a
            ' non-Nothing provider. The list is always assigned from the XML.
            documentType.RelatedStatuses = GartaNiaObjectList(Of DocumentStatus).FromXml(provider.DocumentStatus, currentElement, "relatedStatuses")

            ' HasAttribute is checked here instead of Attributes(...) IsNot Nothing; both test for
            ' the same attribute.
            If currentElement.HasAttribute("documentNameCreatePattern") Then documentType.DocumentNameCreatePattern = GetString(currentElement, "documentNameCreatePattern")
            If currentElement.HasAttribute("documentExportNamePattern") Then documentType.DocumentExportNamePattern = GetString(currentElement, "documentExportNamePattern")

            ' An integer with no matching OnDocumentImport member is cast without any check.
            If currentElement.HasAttribute("onDocumentImport") Then documentType.OnDocumentImport = CType(GetInteger(currentElement, "onDocumentImport"), OnDocumentImport)

            If currentElement.HasAttribute("defaultDocumentDirection") Then documentType.DefaultDocumentDirection = CType(GetInteger(currentElement, "defaultDocumentDirection"), Enums.DocumentDirection)
            If currentElement.HasAttribute("isDocumentDirectionMandatory") Then documentType.IsDocumentDirectionMandatory = GetBoolean(currentElement, "isDocumentDirectionMandatory")

            If currentElement.HasAttribute("documentTypeUsage") Then documentType.DocumentTypeUsage = CType(GetInteger(currentElement, "documentTypeUsage"), DocumentTypeUsage)
            If currentElement.HasAttribute("checkInDesignId") Then documentType.CheckInDesignId = GetInteger(currentElement, "checkInDesignId")

            If currentElement.HasAttribute("documentTypeAccessibility") Then documentType.DocumentTypeAccessibility = CType(GetInteger(currentElement, "documentTypeAccessibility"), DocumentTypeAccessibility)

            If currentElement.HasAttribute("signingMessageId") Then documentType.SigningMessageId = GetInteger(currentElement, "signingMessageId")
            Return documentType


        End Function

        Public Shared Function FromUserFriendlyXml(provider As Provider, currentElement As System.Xml.XmlElement, version As String) As DocumentType
            ' Only version "1.0" is recognised; any other version string, Nothing included, throws
            ' NotImplementedException.
            Select Case version
                Case "1.0"
                    Return FromUserFriendlyXmlVersion1_0(provider, currentElement)

                Case Else
                    Throw New NotImplementedException("Parsing is not implemented for type """ & GetType(DocumentType).Name & """ in  version " & version)

            End Select
        End Function


        Protected Shared Function FromUserFriendlyXmlVersion1_0(provider As Provider, currentElement As System.Xml.XmlElement) As DocumentType
            ' Version 1.0 uses the plain XML format unchanged, matching
            ' ToUserFriendlyXmlVersion1_0, which just calls ToXml.
            Return DocumentType.FromXml(provider, currentElement)
        End Function
    End Class
End Namespace
