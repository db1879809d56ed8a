' Models a configurable file type and sends its persistence (save, delete, name check, in-use
' check, load and copy) through the `FileType` member of the supplied `Provider`. Instance methods
' use the provider the object was built with, while the shared methods take one as an argument. A
' `FileTypeId` of 0 marks an object that has not been saved yet: `Save` writes back the id the
' provider assigns, and several methods skip the provider while the id is 0. Related templates,
' document registration types, statuses, the property profile and the icon are each cached in a
' backing field and loaded on first read. `ToXml` and `FromXml` map the fields to XML attributes
' and child lists under the same names, so the two methods must be changed together.
Imports System.Drawing
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Icon

Namespace Model
    ''' <summary>
    ''' Instances are created only inside this assembly, through `Create`, `FromXml` or the
    ''' provider's loaders. Every instance keeps the provider it was built with, and the lazy
    ''' properties and instance methods use that provider.
    ''' </summary>
    Public Class FileType
        Inherits GartaNiaObject

#Region "Constants"

        ''' <summary>
        ''' Keys of the dictionary returned by the provider's `Save`. Only the file type id key is
        ''' read in this class. That key is also used as the parameter name when `LoadById` rejects
        ''' a negative id.
        ''' </summary>
        Public Const CONST_RETURN_FILE_TYPE_ID As String = "FileTypeId"
        Public Const CONST_RETURN_LOG_ENTRY_ID As String = "LogEntryId"
        Public Const CONST_RETURN_LOG_ENTRY_DATA_ID As String = "LogEntryDataId"

#End Region ' Constants

#Region "Constructor"

        ''' <summary>
        ''' Only the inherited part is set up here. Every property keeps its default, so
        ''' `FileTypeId` is 0 and `IsNewObject` is True until `Save` or `FromXml` sets an id.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region ' Constructor


#Region "Methods"

        ''' <summary>
        ''' Passes both the current id and the current name, so the provider can check the name
        ''' against file types other than this one. What True means is decided by the provider.
        ''' </summary>
        Public Function CheckName() As Boolean
            Return Me.Provider.FileType.CheckName(Me.FileTypeId, Me.Name)
        End Function

        ''' <summary>
        ''' Deletes the stored record by id only. This object keeps its `FileTypeId` and all field
        ''' values afterwards.
        ''' </summary>
        Public Sub Delete()
            Me.Provider.FileType.Delete(Me.FileTypeId)
        End Sub

        Public Function InUse() As Boolean
            ' An unsaved object (id 0) cannot be referenced by anything, so False is returned
            ' without calling the provider.
            If Me.FileTypeId = 0 Then
                Return False
            Else
                Return Me.Provider.FileType.InUse(Me.FileTypeId)
            End If
        End Function

        ''' <summary>
        ''' Always throws. Callers that need fresh data must load a new instance through `LoadById`
        ''' instead.
        ''' </summary>
        Public Overrides Sub Reload()
            ' Reload from server is not possible when parent document type is not saved to database.
            Throw New NotImplementedException
        End Sub

        Public Function Save() As Dictionary(Of String, Integer)
            ' The provider decides whether this is an insert or an update and returns the
            ' resulting ids under the `CONST_RETURN_*` keys.
            Dim Result As Dictionary(Of String, Integer) = Me.Provider.FileType.Save(Me)
            ' The id is copied back, so a new object becomes a saved one. For example, with id 0
            ' and a result of FileTypeId=42, `FileTypeId` becomes 42 and `IsNewObject` turns
            ' False. If the key is missing, the dictionary lookup throws and the id is left
            ' unchanged.
            Me.FileTypeId = Result(FileType.CONST_RETURN_FILE_TYPE_ID)

            Return Result
        End Function

#End Region ' Methods

#Region "Shared methods"
#Region "Copy"

        ''' <summary>
        ''' Validates before calling the provider. The provider must not be Nothing, the source id
        ''' must be positive, and the new name must be non-empty. An empty or missing name raises
        ''' `ArgumentOutOfRangeException` rather than `ArgumentNullException`. The returned object
        ''' is whatever the provider's `Copy` produces.
        ''' </summary>
        Public Shared Function Copy(ByVal provider As Provider, ByVal originalFileTypeId As Integer, ByVal newName As String) As FileType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            If originalFileTypeId <= 0 Then Throw New ArgumentOutOfRangeException("OriginalFileTypeId", "Parameter must be greater than zero")
            If String.IsNullOrEmpty(newName) Then Throw New ArgumentOutOfRangeException("NewName", "Parameter mustn't be empty or nothing")
            Return provider.FileType.Copy(originalFileTypeId, newName)
        End Function

#End Region ' Copy
#Region "GetAllAllowed"

        ''' <summary>
        ''' Which file types count as allowed is decided entirely by the provider. This method only
        ''' guards against a missing provider.
        ''' </summary>
        Public Shared Function LoadAllAllowed(ByVal provider As Provider) As GartaNiaObjectList(Of FileType)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.FileType.LoadAllAllowed()
        End Function

#End Region ' GetAllAllowed

#Region " ArePermissionsAllowed "

        ''' <summary>
        ''' Reads the global setting from the shared `Settings.AllSettings` rather than from a
        ''' provider, and takes its user-level value.
        ''' </summary>
        Public Shared Function ArePermissionsAllowed() As Boolean
            Dim Value As DropDownValueNew = Settings.AllSettings(SettingEnum.SagsstyringPåBrugerniveau).Value
            Dim DropDownValue As SettingDropDownItemNew = Value(TypeSetting.UserSetting)

            ' Only the explicit `No` value disables permissions. Any other drop-down value,
            ' including ones added later, results in True.
            If DropDownValue = SettingDropDownItemNew.No Then
                Return False
            Else
                Return True
            End If ' If DropDownValue = SettingDropDownItemNew.No Then
        End Function

#End Region 'ArePermissionsAllowed


#End Region ' Shared methods

#Region "Models Shared methods"
#Region "SQL function handling"
#Region "FileType"

        ''' <summary>
        ''' Pass-through to the provider. Neither the id nor the action value is checked here.
        ''' </summary>
        Public Shared Sub UpdateArchivingActionForExistedObjects(ByVal provider As Provider, ByVal fileTypeId As Integer, archivingAction As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.FileType.UpdateArchivingActionForExistedItems(fileTypeId, archivingAction)
        End Sub

        ''' <summary>
        ''' Shared counterpart of the instance `CheckName`, for callers that hold only an id and a
        ''' name rather than a loaded object.
        ''' </summary>
        Public Shared Function CheckName(ByVal provider As Provider, ByVal fileTypeId As Integer, ByVal name As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.FileType.CheckName(fileTypeId, name)
        End Function

        ''' <summary>
        ''' Returns an unsaved object with id 0 and default values. Nothing is written until `Save`
        ''' is called.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As FileType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New FileType(provider)
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, ByVal fileTypeId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.FileType.Delete(fileTypeId)
        End Sub

        Public Shared Function InUse(ByVal provider As Provider, ByVal fileTypeId As Integer) As Boolean
            ' The zero check comes before the provider check, so id 0 returns False even when the
            ' provider is Nothing. Negative ids are passed on to the provider.
            If fileTypeId = 0 Then
                Return False
            Else
                If provider Is Nothing Then Throw New ArgumentNullException("provider")
                Return provider.FileType.InUse(fileTypeId)
            End If
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of FileType)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.FileType.LoadAll()
        End Function

        ''' <summary>
        ''' Removes from the list the one file type whose id equals the admin-level value of the
        ''' "show for all" setting. A Nothing list is left alone.
        ''' </summary>
        Public Shared Sub RemovePublicAccess(ByRef fileTypeList As GartaNiaObjectList(Of FileType))
            If Not fileTypeList Is Nothing Then
                ' Stays 0 when the setting has no value. In that case only an unsaved file type
                ' (id 0) in the list would match and be removed.
                Dim LPublicAccess As Integer
                Dim lDropDownListValue As GartaNiaObjectListValue(Of PseudoTuples.PseudoTuple(Of Integer, String)) = Settings.AllSettings(SettingEnum.SagsstyringVisForAlleAfJuraenhed).Value

                If Not lDropDownListValue Is Nothing Then
                    ' Reads the admin-level entry of the drop-down list setting and takes the id
                    ' stored in it.
                    LPublicAccess = lDropDownListValue(TypeSetting.AdminSetting, False)
                End If ' If Not lDropDownListValue Is Nothing Then

                ' Example: if the setting holds id 7 and the list has ids 3, 7 and 9, the list
                ' ends up as 3 and 9.
                For Each LFileType As FileType In fileTypeList
                    If LFileType.FileTypeId = LPublicAccess Then
                        fileTypeList.Remove(LFileType)
                        ' Leaving the loop right after `Remove` means the enumeration does not
                        ' continue over a list that changed during the loop. At most one item is
                        ' removed, even if the id occurs twice.
                        Exit For
                    End If
                Next
            End If ' If Not fileTypeList Is Nothing Then
        End Sub

        Public Shared Function LoadById(provider As Provider, FileTypeId As Integer) As FileType
            ' Id 0 means "no file type" and returns Nothing before the provider is checked. A
            ' missing provider therefore only fails for non-zero ids.
            If FileTypeId = 0 Then
                Return Nothing
            Else
                If provider Is Nothing Then Throw New ArgumentNullException("provider")
                ' Negative ids are rejected here, so only positive ids reach the provider.
                If FileTypeId <= 0 Then Throw New ArgumentOutOfRangeException(CONST_RETURN_FILE_TYPE_ID, FileTypeId, "The parameter have a value above 0")
                Return provider.FileType.LoadById(FileTypeId)
            End If
        End Function

#End Region ' FileType

#End Region ' SQL function handling

        Public Property DesignId As Integer

        Public Property DocumentNumberSeriesId As Integer

        Public Property FileNumberSeriesId As Integer

        Public Property FileTypeId As Integer

        Public Property IsNumberEditable As Boolean

        ''' <summary>
        ''' Length limit published for callers. The `Name` property itself does not enforce it.
        ''' </summary>
        Public Const NameMaxLength As Integer = 255

        Public Property Name As String

        ''' <summary>
        ''' Cached profile object, kept in step with `_PropertyProfileId` by both setters below.
        ''' </summary>
        Private _PropertyProfile As PropertyProfile
        Public Property PropertyProfile As PropertyProfile
            Get
                ' Loads on first read by the stored id. This includes id 0, whose result depends
                ' on the provider. If the loader returns Nothing, the next read tries again.
                If _PropertyProfile Is Nothing Then
                    _PropertyProfile = Me.Provider.PropertyProfile.LoadById(_PropertyProfileId)
                End If
                Return _PropertyProfile
            End Get
            Set(value As PropertyProfile)
                ' Assigning an object also updates the id, and assigning Nothing resets the id to
                ' 0. This keeps `PropertyProfileId`, which is the value saved and serialized,
                ' consistent with the object.
                If value Is Nothing Then
                    _PropertyProfileId = 0
                Else
                    _PropertyProfileId = value.PropertyProfileId
                End If
                _PropertyProfile = value
            End Set
        End Property
        Private _PropertyProfileId As Integer

        Public Property PropertyProfileId As Integer
            Get
                Return _PropertyProfileId
            End Get
            Set(value As Integer)
                ' The cache is dropped only when the id really changes, so setting the same id
                ' keeps an already loaded profile. Example: with profile 5 cached, setting 8
                ' clears the cache, and the next `PropertyProfile` read loads profile 8.
                If value <> _PropertyProfileId Then
                    _PropertyProfile = Nothing
                End If
                _PropertyProfileId = value
            End Set
        End Property

        Public Property ContextMenuId As Integer

        Public Property PropertiesMenuId As Integer

        Public Property RibbonMenuId As Integer

        Public Property DisplayNamePattern As String

#Region "Implementation of interface ICommonObject (see original desription in declaration module for more details)"

        ''' <summary>
        ''' Id 0 is the unsaved marker used throughout the class. `Save` and `FromXml` are the
        ''' places in this class that set a real id.
        ''' </summary>
        Public Overrides ReadOnly Property IsNewObject As Boolean
            Get
                Return FileTypeId = 0
            End Get
        End Property

#End Region ' Implementation of interface ICommonObject (see original desription in declaration module for more details)
#End Region ' Models Shared methods

#Region "Properties"

        Public Property ReportTemplates() As GartaNiaObjectList(Of Document)
            Get
                ' Loads only while the cache is empty and the load flag is True. With the flag
                ' False and nothing assigned, the property returns Nothing. Assigning Nothing
                ' while the flag is True makes the next read load again.
                If _ReportTemplates Is Nothing AndAlso ReportTemplatesLoadFromServer Then

                    ' Unlike the related lists below, this load always passes False as the last
                    ' argument instead of a caller-supplied value.
                    _ReportTemplates = Document.LoadReportTemplatesByFileTypeId(Me.Provider, _FileTypeId, False)

                End If ' If _ReportTemplates Is Nothing AndAlso ReportTemplatesLoadFromServer Then
                Return _ReportTemplates
            End Get
            Set(value As GartaNiaObjectList(Of Document))
                _ReportTemplates = value
            End Set
        End Property
        Private _ReportTemplates As GartaNiaObjectList(Of Document)
        ''' <summary>
        ''' Set to False to stop the getter from going to the server. The flag is serialized, so a
        ''' copy rebuilt from XML keeps the same behaviour.
        ''' </summary>
        Public Property ReportTemplatesLoadFromServer As Boolean = True

        ''' <summary>
        ''' Default indexed property. `checkPermissions` only matters on the first load. Once the
        ''' list is cached, a read with a different argument returns the same list. For example,
        ''' reading (True) and then (False) both return the list loaded with True.
        ''' </summary>
        Default Public Property RelatedTemplates(checkPermissions As Boolean) As GartaNiaObjectList(Of Document)
            Get
                If _RelatedTemplates Is Nothing AndAlso RelatedTemplatesLoadFromServer Then

                    _RelatedTemplates = Document.LoadRelatedTemplatesByFileTypeId(Me.Provider, _FileTypeId, checkPermissions)

                End If ' If _RelatedTemplates Is Nothing AndAlso RelatedTemplatesLoadFromServer Then
                Return _RelatedTemplates
            End Get
            Set(value As GartaNiaObjectList(Of Document))
                _RelatedTemplates = value
            End Set
        End Property
        Private _RelatedTemplates As GartaNiaObjectList(Of Document)
        Public Property RelatedTemplatesLoadFromServer As Boolean = True


        ''' <summary>
        ''' Caches the same way as `RelatedTemplates`: the first read's `checkPermissions` decides
        ''' the contents until the list is reassigned.
        ''' </summary>
        Public Property RelatedDocumentRegistrationTypes(checkPermissions As Boolean) As GartaNiaObjectList(Of DocumentType)
            Get
                If _RelatedDocumentRegistrationTypes Is Nothing AndAlso RelatedDocumentRegistrationTypesLoadFromServer Then

                    _RelatedDocumentRegistrationTypes = DocumentType.LoadDocumentRegistrationTypesByFileTypeId(Me.Provider, _FileTypeId, checkPermissions)

                End If ' If _RelatedDocumentRegistrationTypes Is Nothing AndAlso RelatedDocumentRegistrationTypesLoadFromServer Then
                Return _RelatedDocumentRegistrationTypes
            End Get
            Set(value As GartaNiaObjectList(Of DocumentType))
                _RelatedDocumentRegistrationTypes = value
            End Set
        End Property
        Private _RelatedDocumentRegistrationTypes As GartaNiaObjectList(Of DocumentType)
        Public Property RelatedDocumentRegistrationTypesLoadFromServer As Boolean = True

        Public Property HasPermission As Boolean = False

        ''' <summary>
        ''' Serialized under the attribute name "archivable", not under the property name.
        ''' </summary>
        Public Property ArchivingAction As Integer

        Public Property FileColumnView As Integer

        Public Property DocumentFolderColumnView As Integer

        Public Property EmailFolderColumnView As Integer

        Public Property IsStatusesEnabled As Boolean

        Public Property RelatedStatuses As GartaNiaObjectList(Of FileStatus)
            Get
                ' Never returns Nothing. A missing list is replaced by a new empty one, never
                ' loaded from the server, so assigning Nothing amounts to clearing the statuses.
                If _RelatedStatuses Is Nothing Then
                    _RelatedStatuses = New GartaNiaObjectList(Of FileStatus)
                End If
                Return _RelatedStatuses
            End Get
            Set(value As GartaNiaObjectList(Of FileStatus))
                _RelatedStatuses = value
            End Set
        End Property
        Private _RelatedStatuses As GartaNiaObjectList(Of FileStatus)

        Public Property IsTemplatesLimited As Boolean

        Public Property DesignName As String

        Public Property FileNameCreatePattern As String = ""

        Public Property DefaultStatusId As Integer

        ''' <summary>
        ''' Stored in XML as the integer value of the enum.
        ''' </summary>
        Public Property SortingOrder As System.ComponentModel.ListSortDirection


        Public Property IsDocumentRegistrationTypeLimited As Boolean

        Public Property AllowedDocumentRegistrationTypes As GartaNiaObjectList(Of DocumentType)
            Get
                ' Computed on first read from this object as a whole, with no load-from-server
                ' flag. It is not written by `ToXml`, so a copy rebuilt from XML computes it
                ' again.
                If _AllowedDocumentRegistrationTypes Is Nothing Then
                    _AllowedDocumentRegistrationTypes = DocumentType.GetDocumentRegistrationTypes(Me.Provider, Me)
                End If
                Return _AllowedDocumentRegistrationTypes
            End Get
            Set(value As GartaNiaObjectList(Of DocumentType))
                _AllowedDocumentRegistrationTypes = value
            End Set
        End Property
        Private _AllowedDocumentRegistrationTypes As GartaNiaObjectList(Of DocumentType)

        Public Property IconId As Integer = 0

        Public ReadOnly Property Icon As Model.Icon.Icon
            Get
                ' An `IconId` of 0 or less gives Nothing. Once loaded, the icon stays cached even
                ' if `IconId` changes later.
                If _Icon Is Nothing AndAlso IconId > 0 Then


                    ' Icon loading takes the database provider type. If this object's provider is
                    ' another kind, `TryCast` yields Nothing and that is what gets passed to
                    ' `LoadById`.
                    Dim lProvider As GartaNia.Fundamentals.Model.Providers.Database.Provider = TryCast(Me.Provider, GartaNia.Fundamentals.Model.Providers.Database.Provider)

                    _Icon = Model.Icon.Icon.LoadById(lProvider, IconId, True)
                    ' A failed lookup is replaced by a newly created icon and cached, so later
                    ' reads do not query again.
                    If _Icon Is Nothing Then
                        _Icon = Model.Icon.Icon.Create(Me.Provider)
                    End If
                End If ' If _Icon Is Nothing AndAlso IconId > 0 Then
                Return _Icon
            End Get
        End Property

        Private _Icon As Model.Icon.Icon

        ''' <summary>
        ''' White is the default, and `ToXml` omits the color while it is still white.
        ''' </summary>
        Public Property BackgroundColor As Color = Color.White

        ''' <summary>
        ''' Integer view of `BackgroundColor`, used for XML. Reading and writing it changes
        ''' `BackgroundColor` directly, so there is no separate field.
        ''' </summary>
        Public Property ArgbBackgroundColor As Integer
            Get
                Return BackgroundColor.ToArgb
            End Get
            Set(value As Integer)
                BackgroundColor = Color.FromArgb(value)
            End Set
        End Property

        ''' <summary>
        ''' Length limit published for callers. The `Description` property does not enforce it.
        ''' </summary>
        Public Const DescriptionMaxLength As Integer = 300
        Public Property Description As String

        ''' <summary>
        ''' Nothing here is the default `Date` value. `ToXml` treats that value as "not set" and
        ''' skips the attribute.
        ''' </summary>
        Public Property Created As Date = Nothing
        ''' <summary>
        ''' Nothing for an Integer is 0, so a creator id of 0 is never written to XML.
        ''' </summary>
        Public Property CreatedBy As Integer = Nothing
        Public Property CreatedBy_DisplayName As String = String.Empty

        Public Property LastEdited As Date = Nothing
        Public Property LastEditedBy As Integer = Nothing
        Public Property LastEditedBy_DisplayName As String = String.Empty


        ''' <summary>
        ''' Written to XML under the short name "cDCI", and only when positive.
        ''' </summary>
        Public Property ConversationDiscardingCodeId As Integer = 0

#End Region ' Properties

#Region "Override methods from ancestor (see original description in ancestor for more details)"

        ''' <summary>
        ''' Serialization of actual object to given XML element.
        ''' </summary>
        ''' <param name="parentElement">XML element that will represent result of serialization.</param>
        ''' <returns>XML element that represents serialized object.</returns>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            ' The base call produces the element that carries all attributes below. Every
            ' attribute name here must match the one read in `FromXml`.
            Dim Result As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(Result, "fileTypeId", fileTypeId)
            SetAttribute(Result, "propertyProfileId", PropertyProfileId)
            SetAttribute(Result, "name", name)
            SetAttribute(Result, "fileNumberSeriesId", fileNumberSeriesId)
            SetAttribute(Result, "documentNumberSeriesId", documentNumberSeriesId)
            SetAttribute(Result, "designId", designId)
            SetAttribute(Result, "isNumberEditable", isNumberEditable)
            SetAttribute(Result, "contextMenuId", ContextMenuId)
            SetAttribute(Result, "propertiesMenuId", PropertiesMenuId)
            SetAttribute(Result, "ribbonMenuId", RibbonMenuId)
            SetAttribute(Result, "displayNamePattern", DisplayNamePattern)
            ' The backing fields are used instead of the properties, so serializing never triggers
            ' a server load. Lists that were never loaded are simply left out.
            If Not _ReportTemplates Is Nothing Then
                _ReportTemplates.ToXml(Result, "reportTemplates")
            End If
            If Not _RelatedTemplates Is Nothing Then
                _RelatedTemplates.ToXml(Result, "relatedTemplates")
            End If
            If Not _RelatedDocumentRegistrationTypes Is Nothing Then
                _RelatedDocumentRegistrationTypes.ToXml(Result, "relatedDocumentRegistrationTypes")
            End If
            SetAttribute(Result, "hasPermission", HasPermission)
            SetAttribute(Result, "archivable", ArchivingAction)
            SetAttribute(Result, "fileColumnView", FileColumnView)
            SetAttribute(Result, "documentFolderColumnView", DocumentFolderColumnView)
            SetAttribute(Result, "emailFolderColumnView", EmailFolderColumnView)
            SetAttribute(Result, "isStatusesEnabled", IsStatusesEnabled)
            SetAttribute(Result, "isTemplatesLimited", IsTemplatesLimited)

            If Not _RelatedStatuses Is Nothing Then
                _RelatedStatuses.ToXml(Result, "relatedStatuses")
            End If

            ' The load flags are written too, so that a rebuilt copy knows whether its empty lists
            ' may still be loaded from the server.
            SetAttribute(Result, "reportTemplatesLoadFromServer", ReportTemplatesLoadFromServer)
            SetAttribute(Result, "relatedTemplatesLoadFromServer", RelatedTemplatesLoadFromServer)
            SetAttribute(Result, "relatedDocumentRegistrationTypesLoadFromServer", RelatedDocumentRegistrationTypesLoadFromServer)

            SetAttribute(Result, "designName", designName)
            SetAttribute(Result, "fileNameCreatePattern", fileNameCreatePattern)
            SetAttribute(Result, "defaultStatusId", defaultStatusId)
            SetAttribute(Result, "sortingOrder", CInt(SortingOrder))
            SetAttribute(Result, "isDocumentRegistrationTypeLimited", IsDocumentRegistrationTypeLimited)
            ' Zero is the default that `FromXml` keeps when the attribute is missing, so leaving
            ' it out loses nothing.
            If IconId > 0 Then
                SetAttribute(Result, "iconId", IconId)
            End If

            ' Compared by ARGB value rather than by `Color` equality, so a white value rebuilt
            ' with `Color.FromArgb` still counts as the default and is left out.
            If ArgbBackgroundColor <> Color.White.ToArgb Then
                SetAttribute(Result, "argbBackgroundColor", ArgbBackgroundColor)
            End If

            SetAttribute(Result, "description", Description)

            ' Default dates, ids of 0 and empty names are omitted. `FromXml` leaves these fields
            ' at the same defaults when the attributes are absent.
            If Not Created = Nothing Then
                SetAttribute(Result, "created", Created)
            End If

            If Not CreatedBy = Nothing Then
                SetAttribute(Result, "createdBy", CreatedBy)
            End If

            If Not String.IsNullOrEmpty(CreatedBy_DisplayName) Then
                SetAttribute(Result, "createdBy_DisplayName", CreatedBy_DisplayName)
            End If

            If Not LastEdited = Nothing Then
                SetAttribute(Result, "lastEdited", LastEdited)
            End If

            If Not LastEditedBy = Nothing Then
                SetAttribute(Result, "lastEditedBy", LastEditedBy)
            End If

            If Not String.IsNullOrEmpty(LastEditedBy_DisplayName) Then
                SetAttribute(Result, "lastEditedBy_DisplayName", LastEditedBy_DisplayName)
            End If

            If ConversationDiscardingCodeId > 0 Then
                SetAttribute(Result, "cDCI", ConversationDiscardingCodeId.ToString)
            End If

            Return Result
        End Function


        ''' <summary>
        ''' Serialization of actual object to given XML element in user friendly format version 1.0.
        ''' </summary>
        ''' <param name="parentElement">XML element that will represent result of serialization.</param>
        ''' <remarks></remarks>
        Protected Overrides Function ToUserFriendlyXmlVersion1_0(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            ' Version 1.0 of the user-friendly format is the same as the regular XML.
            Return ToXml(parentElement)
        End Function

        ''' <summary>
        ''' Deserialization of XML element to object itself.
        ''' </summary>
        ''' <param name="currentElement">Parsed element.</param>
        ''' <remarks></remarks>
        Public Overloads Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As FileType
            ' The element's tag must be exactly the type name "FileType". Any other element raises
            ' `ArgumentException` before an object is created.
            If Not currentElement.Name = GetType(FileType).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FileType).Name, currentElement.Name))
            End If


            Dim Result As New FileType(provider)

            ' These first seven values are read without a presence check. Most later attributes
            ' are read only if present, so the property defaults remain for older XML.
            Result.FileTypeId = SerializableObject.GetInteger(currentElement, "fileTypeId")
            Result.PropertyProfileId = SerializableObject.GetInteger(currentElement, "propertyProfileId")
            Result.Name = SerializableObject.GetString(currentElement, "name")
            Result.FileNumberSeriesId = SerializableObject.GetInteger(currentElement, "fileNumberSeriesId")
            Result.DocumentNumberSeriesId = SerializableObject.GetInteger(currentElement, "documentNumberSeriesId")
            Result.DesignId = SerializableObject.GetInteger(currentElement, "designId")
            Result.IsNumberEditable = SerializableObject.GetBoolean(currentElement, "isNumberEditable")
            ' Two presence checks appear in this method: `Attributes(name) Is Nothing` and
            ' `HasAttribute(name)`. Both mean the attribute is absent.
            If Not currentElement.Attributes("contextMenuId") Is Nothing Then
                Result.ContextMenuId = SerializableObject.GetInteger(currentElement, "contextMenuId")
            End If
            If Not currentElement.Attributes("propertiesMenuId") Is Nothing Then
                Result.PropertiesMenuId = SerializableObject.GetInteger(currentElement, "propertiesMenuId")
            End If
            If Not currentElement.Attributes("ribbonMenuId") Is Nothing Then
                Result.RibbonMenuId = SerializableObject.GetInteger(currentElement, "ribbonMenuId")
            End If
            If Not currentElement.Attributes("displayNamePattern") Is Nothing Then
                Result.DisplayNamePattern = SerializableObject.GetString(currentElement, "displayNamePattern")
            End If
            ' The lists are read before the load flags below. If a list comes back Nothing and its
            ' flag stays at the default True, the property getter loads it from the server on
            ' first read.
            Result.ReportTemplates = GartaNiaObjectList(Of Document).FromXml(provider.Document, currentElement, "reportTemplates")
            Result._RelatedTemplates = GartaNiaObjectList(Of Document).FromXml(provider.Document, currentElement, "relatedTemplates")
            Result._RelatedDocumentRegistrationTypes = GartaNiaObjectList(Of DocumentType).FromXml(provider.DocumentType, currentElement, "relatedDocumentRegistrationTypes")

            If Not currentElement.Attributes("hasPermission") Is Nothing Then
                Result.HasPermission = SerializableObject.GetBoolean(currentElement, "hasPermission")
            End If
            If Not currentElement.Attributes("archivable") Is Nothing Then
                Result.ArchivingAction = SerializableObject.GetInteger(currentElement, "archivable")
            End If
            If Not currentElement.Attributes("fileColumnView") Is Nothing Then
                Result.FileColumnView = SerializableObject.GetInteger(currentElement, "fileColumnView")
            End If
            If Not currentElement.Attributes("documentFolderColumnView") Is Nothing Then
                Result.DocumentFolderColumnView = SerializableObject.GetInteger(currentElement, "documentFolderColumnView")
            End If
            If Not currentElement.Attributes("emailFolderColumnView") Is Nothing Then
                Result.EmailFolderColumnView = SerializableObject.GetInteger(currentElement, "emailFolderColumnView")
            End If
            If Not currentElement.Attributes("isStatusesEnabled") Is Nothing Then
                Result.IsStatusesEnabled = SerializableObject.GetBoolean(currentElement, "isStatusesEnabled")
            End If
            If Not currentElement.Attributes("isTemplatesLimited") Is Nothing Then
                Result.IsTemplatesLimited = SerializableObject.GetBoolean(currentElement, "isTemplatesLimited")
            End If

            ' If no status list is read, the `RelatedStatuses` getter still returns an empty list,
            ' never Nothing.
            Result.RelatedStatuses = GartaNiaObjectList(Of FileStatus).FromXml(provider.FileStatus, currentElement, "relatedStatuses")
            If Not currentElement.Attributes("reportTemplatesLoadFromServer") Is Nothing Then
                Result.ReportTemplatesLoadFromServer = SerializableObject.GetBoolean(currentElement, "reportTemplatesLoadFromServer")
            End If
            If Not currentElement.Attributes("relatedTemplatesLoadFromServer") Is Nothing Then
                Result.RelatedTemplatesLoadFromServer = SerializableObject.GetBoolean(currentElement, "relatedTemplatesLoadFromServer")
            End If
            If Not currentElement.Attributes("relatedDocumentRegistrationTypesLoadFromServer") Is Nothing Then
                Result.RelatedDocumentRegistrationTypesLoadFromServer = SerializableObject.GetBoolean(currentElement, "relatedDocumentRegistrationTypesLoadFromServer")
            End If
            If Not currentElement.Attributes("designName") Is Nothing Then
                Result.DesignName = SerializableObject.GetString(currentElement, "designName")
            End If

            If currentElement.HasAttribute("fileNameCreatePattern") Then
                Result.FileNameCreatePattern = SerializableObject.GetString(currentElement, "fileNameCreatePattern")
            End If

            If currentElement.HasAttribute("defaultStatusId") Then
                Result.DefaultStatusId = SerializableObject.GetInteger(currentElement, "defaultStatusId")
            End If

            If currentElement.HasAttribute("sortingOrder") Then
                ' The integer is cast to the enum with no range check, so any stored number is
                ' accepted.
                Result.SortingOrder = CType(SerializableObject.GetInteger(currentElement, "sortingOrder"), System.ComponentModel.ListSortDirection)
            End If

            If currentElement.HasAttribute("isDocumentRegistrationTypeLimited") Then
                Result.IsDocumentRegistrationTypeLimited = SerializableObject.GetBoolean(currentElement, "isDocumentRegistrationTypeLimited")
            End If

            If currentElement.HasAttribute("iconId") Then
                Result.IconId = SerializableObject.GetInteger(currentElement, "iconId")
            End If

            If currentElement.HasAttribute("argbBackgroundColor") Then
                ' Goes through `ArgbBackgroundColor`, so this sets `BackgroundColor`.
                Result.ArgbBackgroundColor = SerializableObject.GetInteger(currentElement, "argbBackgroundColor")
            End If

            If currentElement.HasAttribute("description") Then
                Result.Description = SerializableObject.GetString(currentElement, "description")
            End If

            If currentElement.HasAttribute("created") Then
                Result.Created = SerializableObject.GetDate(currentElement, "created")
            End If

            If currentElement.HasAttribute("createdBy") Then
                Result.CreatedBy = SerializableObject.GetInteger(currentElement, "createdBy")
            End If

            If currentElement.HasAttribute("createdBy_DisplayName") Then
                Result.CreatedBy_DisplayName = SerializableObject.GetString(currentElement, "createdBy_DisplayName")
            End If

            If currentElement.HasAttribute("lastEdited") Then
                Result.LastEdited = SerializableObject.GetDate(currentElement, "lastEdited")
            End If

            If currentElement.HasAttribute("lastEditedBy") Then
                Result.LastEditedBy = SerializableObject.GetInteger(currentElement, "lastEditedBy")
            End If

            If currentElement.HasAttribute("lastEditedBy_DisplayName") Then
                Result.LastEditedBy_DisplayName = SerializableObject.GetString(currentElement, "lastEditedBy_DisplayName")
            End If

            If currentElement.HasAttribute("cDCI") Then
                Result.ConversationDiscardingCodeId = SerializableObject.GetInteger(currentElement, "cDCI")
            End If


            Return Result
        End Function

        ''' <summary>
        ''' Creates object from XML content.
        ''' </summary>
        ''' <param name="provider">Data provider.</param>
        ''' <param name="currentElement">XLM element with data.</param>
        ''' <param name="version">Expected version</param>
        ''' <returns>New created object.</returns>
        ''' <remarks>Version change may only be caused by structural 
        ''' change of XML.</remarks>
        Public Overloads Shared Function FromUserFriendlyXml(provider As Provider, currentElement As System.Xml.XmlElement, version As String) As FileType
            ' Only "1.0" is understood. Any other version string, including Nothing, throws
            ' `NotImplementedException`.
            Select Case version
                Case "1.0"
                    Return FromUserFriendlyXmlVersion1_0(provider, currentElement)
                Case Else
                    Throw New NotImplementedException(
                            "Parsing is not implemented for type """ & GetType(FileType).Name & """ in " &
                            " version " & version)
            End Select
        End Function

        ''' <summary>
        ''' Creates object defined by XML element.
        ''' </summary>
        ''' <param name="provider">Data provider.</param>
        ''' <param name="currentElement">XML element that represents object.</param>
        ''' <returns>New created object.</returns>
        ''' <remarks></remarks>
        Protected Overloads Shared Function FromUserFriendlyXmlVersion1_0(provider As Provider, currentElement As System.Xml.XmlElement) As FileType
            ' Reads with `FromXml`, which matches `ToUserFriendlyXmlVersion1_0` writing with
            ' `ToXml`.
            Return FromXml(provider, currentElement)
        End Function

        ''' <summary>
        ''' Returns name of the object
        ''' </summary>
        ''' <returns>object name as string</returns>
        ''' <remarks></remarks>
        Public Overrides Function ToString() As String
            ' Returns Nothing for a new object whose name has not been set.
            Return Name
        End Function

#End Region ' Override methods from ancestor (see original description in ancestor for more details)

    End Class
End Namespace
