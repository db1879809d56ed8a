' Hands out the web-service sub-providers of this Provider, each through an overridden read-only
' property. The first read of a property finds its backing field Nothing, builds the web-service
' class with Me as the constructor argument, stores it and returns it. Every later read skips the
' If and returns that same stored reference, so each sub-provider is bound to this one Provider
' instance and keeps its own state between reads. No property reads another, so they can be used
' in any order, and this file builds nothing until asked. The class also declares Shared events
' that subscribers attach to at class level.
Imports GartaNia.Fundamentals.Model.Providers.Search
Imports GartaNia.Fundamentals.Model.Providers.SearchFilter
Imports GartaNia.Fundamentals.Model.Providers.Webservice
Imports GartaNia.Fundamentals.Model.Providers.WorkspaceDirectory
Imports System.ServiceModel
Imports GartaNia.Fundamentals.Model.Providers.AddressBook
Imports GartaNia.Fundamentals.Model.Providers.OutlookProfile
Imports GartaNia.Fundamentals.Model.Providers.Users
Imports GartaNia.CommonClasses.Webservice.Interfaces
Imports GartaNia.Fundamentals.Model.Providers.Taxonomy
Namespace Model.Providers.WebService
    Partial Public NotInheritable Class Provider
        Inherits GartaNia.Fundamentals.Model.Provider

        ''' <summary>
        ''' Shared, so a handler is attached to the class itself rather than to one Provider object;
        ''' subscribers need no instance reference, and the handler stays attached until removed
        ''' with RemoveHandler.
        ''' </summary>
        Public Shared Event SpeedIndexExceptionOccured As SpeedIndexExceptionOccuredEventHandler
        ''' <summary>
        ''' Shared like the event above; its arguments are fixed by the
        ''' ObjectIsUsedExceptionOccuredEventHandler delegate type, so handlers must match that
        ''' signature.
        ''' </summary>
        Public Shared Event ObjectIsUsedExceptionOccured As ObjectIsUsedExceptionOccuredEventHandler
        ''' <summary>
        ''' Shared event typed by SendEmailFailureEventHandler; attaching once covers every Provider
        ''' instance in the process, so attaching again per instance would run the handler
        ''' repeatedly.
        ''' </summary>
        Public Shared Event SendEmailFailure As SendEmailFailureEventHandler
        ''' <summary>
        ''' Shared event whose handler signature is set by
        ''' CheckOutDeletedDocumentOccuredEventHandler; like its neighbours it is declared here and
        ''' has no instance-level counterpart.
        ''' </summary>
        Public Shared Event CheckOutDeletedDocumentOccured As CheckOutDeletedDocumentOccuredEventHandler
        ''' <summary>
        ''' Shared event for a client and server version mismatch; its delegate type
        ''' ClientAndServerVersionsAreDifferentEventHandler sets what a subscriber receives.
        ''' </summary>
        Public Shared Event ClientAndServerVersionsAreDifferent As ClientAndServerVersionsAreDifferentEventHandler
        ''' <summary>
        ''' Shared event typed by AsposeExceptionOccuredEventHandler; handlers attached at startup
        ''' stay in place for the life of the process unless removed.
        ''' </summary>
        Public Shared Event AsposeExceptionOccured As AsposeExceptionOccuredEventHandler
        ''' <summary>
        ''' Shared event for server-side exceptions; the ServerExceptionOccuredEventHandler delegate
        ''' fixes the handler signature.
        ''' </summary>
        Public Shared Event ServerExceptionOccured As ServerExceptionOccuredEventHandler

        ''' <summary>
        ''' Shared event declared apart from the group above; its handlers follow the
        ''' CPRServiceExceptionOccuredEventHandler delegate.
        ''' </summary>
        Public Shared Event CPRServiceExceptionOccured As CPRServiceExceptionOccuredEventHandler
        ''' <summary>
        ''' property provider. Return the right provider for OrganizationHierachy
        ''' </summary>

        Public Overrides ReadOnly Property OrganizationHierachy() As Providers.OrganizationHierachy
            Get
                ' Nothing only before the first read, so the web-service OrganizationHierachy is
                ' built once per Provider; the check is a plain If with no lock.
                If _OrganizationHierachy Is Nothing Then
                    ' Me goes to the constructor, so the new sub-provider is bound to this
                    ' Provider object rather than to a shared or static one.
                    _OrganizationHierachy = New GartaNia.Fundamentals.Model.Providers.WebService.OrganizationHierachy(Me)
                End If

                ' On a second read the If is skipped and this same reference comes back, so any
                ' state the sub-provider holds survives between calls.
                Return _OrganizationHierachy
            End Get
        End Property

        ''' <summary>
        ''' Declared as the base Providers.MetaForms.Form type, so callers code against that type
        ''' while receiving the WebService.MetaForms implementation.
        ''' </summary>
        Public Overrides ReadOnly Property MetaForms_Form As Providers.MetaForms.Form
            Get
                ' First read only: the field is filled here and never cleared in this file, so
                ' every later read returns the same Form object.
                If _MetaForms_Form Is Nothing Then
                    _MetaForms_Form = New GartaNia.Fundamentals.Model.Providers.WebService.MetaForms.Form(Me)
                End If

                Return _MetaForms_Form
            End Get
        End Property
        ''' <summary>
        ''' Own backing field, separate from MetaForms_Form, so reading one never creates or
        ''' replaces the other.
        ''' </summary>
        Public Overrides ReadOnly Property MetaForms_FormVersion As Providers.MetaForms.FormVersion
            Get
                ' Built lazily with Me, like the other MetaForms properties; until this property
                ' is read no FormVersion sub-provider exists.
                If _MetaForms_FormVersion Is Nothing Then
                    _MetaForms_FormVersion = New GartaNia.Fundamentals.Model.Providers.WebService.MetaForms.FormVersion(Me)
                End If

                Return _MetaForms_FormVersion
            End Get
        End Property
        ''' <summary>
        ''' Returns the WebService.MetaForms.Value implementation under its base type
        ''' Providers.MetaForms.Value.
        ''' </summary>
        Public Overrides ReadOnly Property MetaForms_Value As Providers.MetaForms.Value
            Get
                ' Same lazy pattern: Nothing on the first read triggers construction, and any
                ' later read reuses the stored object.
                If _MetaForms_Value Is Nothing Then
                    _MetaForms_Value = New GartaNia.Fundamentals.Model.Providers.WebService.MetaForms.Value(Me)
                End If

                Return _MetaForms_Value
            End Get
        End Property

        ''' <summary>
        ''' Cached PropertySelection sub-provider; two reads return the identical reference, so it
        ''' can be compared with Is.
        ''' </summary>
        Public Overrides ReadOnly Property MetaForms_PropertySelection As Providers.MetaForms.PropertySelection
            Get
                ' Construction happens only here; a caller that never reads the property never
                ' pays for building this object.
                If _MetaForms_PropertySelection Is Nothing Then
                    _MetaForms_PropertySelection = New GartaNia.Fundamentals.Model.Providers.WebService.MetaForms.PropertySelection(Me)
                End If

                Return _MetaForms_PropertySelection
            End Get
        End Property
        ''' <summary>
        ''' Field sub-provider of the MetaForms group, built from the WebService.MetaForms namespace
        ''' with this Provider as owner.
        ''' </summary>
        Public Overrides ReadOnly Property MetaForms_Field As Providers.MetaForms.Field
            Get
                ' Checked on each read, but true only once per Provider, because the assignment
                ' below keeps the field set.
                If _MetaForms_Field Is Nothing Then
                    _MetaForms_Field = New GartaNia.Fundamentals.Model.Providers.WebService.MetaForms.Field(Me)
                End If

                Return _MetaForms_Field
            End Get
        End Property
        ''' <summary>
        ''' FieldEnumValue sub-provider with its own field; it does not share an instance with
        ''' MetaForms_Field.
        ''' </summary>
        Public Overrides ReadOnly Property MetaForms_FieldEnumValue As Providers.MetaForms.FieldEnumValue
            Get
                ' Lazily built on first read and reused afterwards, following the same rule as the
                ' other MetaForms properties.
                If _MetaForms_FieldEnumValue Is Nothing Then
                    _MetaForms_FieldEnumValue = New GartaNia.Fundamentals.Model.Providers.WebService.MetaForms.FieldEnumValue(Me)
                End If

                Return _MetaForms_FieldEnumValue
            End Get
        End Property

        ''' <summary>
        ''' property provider. Return the right provider for Document
        ''' </summary>
        Public Overrides ReadOnly Property Document() As Providers.Document
            Get
                ' Until this first read the field holds Nothing; the WebService.Document built
                ' here then serves every later read on this Provider.
                If _Document Is Nothing Then
                    _Document = New GartaNia.Fundamentals.Model.Providers.WebService.Document(Me)
                End If

                Return _Document
            End Get
        End Property

        ''' <summary>
        ''' property provider. Return the right provider for DocumentContent
        ''' </summary>
        Public Overrides ReadOnly Property DocumentContent() As Providers.DocumentContent
            Get
                ' DocumentContent is cached apart from Document, so the two are separate objects
                ' even though both are built from Me.
                If _DocumentContent Is Nothing Then
                    _DocumentContent = New GartaNia.Fundamentals.Model.Providers.WebService.DocumentContent(Me)
                End If

                Return _DocumentContent
            End Get
        End Property


        ''' <summary>
        ''' property provider. Return the right provider for TemplateFolder
        ''' </summary>
        Public Overrides ReadOnly Property TemplateFolder() As Providers.TemplateFolder
            Get
                ' Built on demand with Me; once set, the field makes the If false and the stored
                ' TemplateFolder is returned directly.
                If _TemplateFolder Is Nothing Then
                    _TemplateFolder = New GartaNia.Fundamentals.Model.Providers.WebService.TemplateFolder(Me)
                End If
                Return _TemplateFolder
            End Get
        End Property

        ''' <summary>
        ''' property provider. Return the right provider for Part
        ''' </summary>
        Public Overrides ReadOnly Property Part() As Providers.Part
            Get
                ' The Part sub-provider is created on the first read only; later reads return the
                ' object stored in _Part.
                If _Part Is Nothing Then
                    _Part = New GartaNia.Fundamentals.Model.Providers.WebService.Part(Me)
                End If
                Return _Part
            End Get
        End Property

        ''' <summary>
        ''' property provider. Return the right provider for DocumentType
        ''' </summary>
        Public Overrides ReadOnly Property DocumentType() As Providers.DocumentType
            Get
                ' Lazy creation of the DocumentType sub-provider; every read after the first gets
                ' the same instance.
                If _DocumentType Is Nothing Then
                    _DocumentType = New GartaNia.Fundamentals.Model.Providers.WebService.DocumentType(Me)
                End If
                Return _DocumentType
            End Get
        End Property

        ''' <summary>
        ''' property provider. Return the right provider for DocumentFlowType
        ''' </summary>
        Public Overrides ReadOnly Property DocumentFlowType() As Providers.DocumentFlowType
            Get
                ' DocumentFlowType has its own field, independent of DocumentFlow below, so each
                ' is built only when it is itself read.
                If _DocumentFlowType Is Nothing Then
                    _DocumentFlowType = New GartaNia.Fundamentals.Model.Providers.WebService.DocumentFlowType(Me)
                End If
                Return _DocumentFlowType
            End Get
        End Property

        ''' <summary>
        ''' property provider. Return the right provider for DocumentFlow
        ''' </summary>
        Public Overrides ReadOnly Property DocumentFlow() As Providers.DocumentFlow
            Get
                ' The DocumentFlow sub-provider is constructed on first access with this Provider
                ' as its owner and cached thereafter.
                If _DocumentFlow Is Nothing Then
                    _DocumentFlow = New GartaNia.Fundamentals.Model.Providers.WebService.DocumentFlow(Me)
                End If
                Return _DocumentFlow
            End Get
        End Property

        ''' <summary>
        ''' Exposed without a summary, but it follows the same lazy rule: one
        ''' WebService.DocumentFlowDisplayStatusItem per Provider, built on first read.
        ''' </summary>
        Public Overrides ReadOnly Property DocumentFlowDisplayStatusItem As Providers.DocumentFlowDisplayStatusItem
            Get
                If _DocumentFlowDisplayStatusItem Is Nothing Then
                    _DocumentFlowDisplayStatusItem = New GartaNia.Fundamentals.Model.Providers.WebService.DocumentFlowDisplayStatusItem(Me)
                End If

                Return _DocumentFlowDisplayStatusItem
            End Get
        End Property

        ''' <summary>
        ''' property provider. Return the right provider for DocumentFlowPredefinedActor
        ''' </summary>
        Public Overrides ReadOnly Property DocumentFlowPredefinedActor() As Providers.DocumentFlowPredefinedActor
            Get
                ' First read builds the predefined-actor sub-provider; its field then stays set,
                ' so the same object returns on every call.
                If _DocumentFlowPredefinedActor Is Nothing Then
                    _DocumentFlowPredefinedActor = New GartaNia.Fundamentals.Model.Providers.WebService.DocumentFlowPredefinedActor(Me)
                End If
                Return _DocumentFlowPredefinedActor
            End Get
        End Property

        ''' <summary>
        ''' property provider. Return the right provider for DocumentFlowResponseType
        ''' </summary>
        Public Overrides ReadOnly Property DocumentFlowResponseType() As Providers.DocumentFlowResponseType
            Get
                ' Cached DocumentFlowResponseType sub-provider, created once from Me when the
                ' field is still Nothing.
                If _DocumentFlowResponseType Is Nothing Then
                    _DocumentFlowResponseType = New GartaNia.Fundamentals.Model.Providers.WebService.DocumentFlowResponseType(Me)
                End If
                Return _DocumentFlowResponseType
            End Get
        End Property

        ''' <summary>
        ''' property provider. Return the right provider for DocumentFlowAction
        ''' </summary>
        Public Overrides ReadOnly Property DocumentFlowAction() As Providers.DocumentFlowAction
            Get
                ' DocumentFlowAction is built lazily like the other DocumentFlow sub-providers and
                ' shares no field with them.
                If _DocumentFlowAction Is Nothing Then
                    _DocumentFlowAction = New GartaNia.Fundamentals.Model.Providers.WebService.DocumentFlowAction(Me)
                End If
                Return _DocumentFlowAction
            End Get
        End Property

        ''' <summary>
        ''' property provider. Return the right provider for FileType
        ''' </summary>
        Public Overrides ReadOnly Property FileType() As Providers.FileType
            Get
                ' The FileType sub-provider is created only when first read and reused afterwards.
                If _FileType Is Nothing Then
                    _FileType = New GartaNia.Fundamentals.Model.Providers.WebService.FileType(Me)
                End If
                Return _FileType
            End Get
        End Property

        ''' <summary>
        ''' property provider. Return the right provider for FileStatus
        ''' </summary>
        Public Overrides ReadOnly Property FileStatus() As Providers.FileStatus
            Get
                ' FileStatus is held in its own field; constructing it does not touch FileType or
                ' File.
                If _FileStatus Is Nothing Then
                    _FileStatus = New GartaNia.Fundamentals.Model.Providers.WebService.FileStatus(Me)
                End If
                Return _FileStatus
            End Get
        End Property

        ''' <summary>
        ''' Lazily created WebService.GeneralNotificationLink, returned under the base
        ''' Providers.GeneralNotificationLink type.
        ''' </summary>
        Public Overrides ReadOnly Property GeneralNotificationLink As Providers.GeneralNotificationLink
            Get
                If _GeneralNotificationLink Is Nothing Then
                    _GeneralNotificationLink = New GartaNia.Fundamentals.Model.Providers.WebService.GeneralNotificationLink(Me)
                End If

                Return _GeneralNotificationLink
            End Get
        End Property

        ''' <summary>
        ''' TaskType sub-provider built on first read with Me and cached for every later read.
        ''' </summary>
        Public Overrides ReadOnly Property TaskType As Providers.TaskType
            Get
                If _TaskType Is Nothing Then
                    _TaskType = New GartaNia.Fundamentals.Model.Providers.WebService.TaskType(Me)
                End If

                Return _TaskType
            End Get
        End Property

        ''' <summary>
        ''' GeneralNotificationType has a field separate from GeneralNotificationLink, so each is
        ''' built on its own first read.
        ''' </summary>
        Public Overrides ReadOnly Property GeneralNotificationType As Providers.GeneralNotificationType
            Get
                If _GeneralNotificationType Is Nothing Then
                    _GeneralNotificationType = New GartaNia.Fundamentals.Model.Providers.WebService.GeneralNotificationType(Me)
                End If

                Return _GeneralNotificationType
            End Get
        End Property

        ''' <summary>
        ''' property provider. Return the right provider for File
        ''' </summary>
        Public Overrides ReadOnly Property File() As Providers.File
            Get
                ' The WebService.File object is built once per Provider; later reads return the
                ' cached reference.
                If _File Is Nothing Then
                    _File = New GartaNia.Fundamentals.Model.Providers.WebService.File(Me)
                End If
                Return _File
            End Get
        End Property
        ''' <summary>
        ''' FileFolder is cached in its own field and built with Me the first time the property is
        ''' read.
        ''' </summary>
        Public Overrides ReadOnly Property FileFolder As Providers.FileFolder
            Get
                If _FileFolder Is Nothing Then
                    _FileFolder = New GartaNia.Fundamentals.Model.Providers.WebService.FileFolder(Me)
                End If
                Return _FileFolder
            End Get
        End Property
        ''' <summary>
        ''' Declared type lives in the Providers.Search namespace, while the instance built is
        ''' WebService.Search.
        ''' </summary>
        Public Overrides ReadOnly Property Search() As Providers.Search.Search
            Get
                ' Lazily constructed on first read; the Search, SearchPreferences, SearchResult
                ' and SearchCriteria properties each keep a separate instance.
                If _Search Is Nothing Then
                    _Search = New GartaNia.Fundamentals.Model.Providers.WebService.Search(Me)
                End If
                Return _Search
            End Get
        End Property
        ''' <summary>
        ''' SearchFilterItem comes from the SearchFilter namespace on the base side and from
        ''' WebService on the built side.
        ''' </summary>
        Public Overrides ReadOnly Property SearchFilterItem() As Providers.SearchFilter.SearchFilterItem
            Get
                If _SearchFilterItem Is Nothing Then
                    _SearchFilterItem = New GartaNia.Fundamentals.Model.Providers.WebService.SearchFilterItem(Me)
                End If
                Return _SearchFilterItem
            End Get
        End Property
        ''' <summary>
        ''' UserToken sub-provider, built once from this Provider and returned as the same object on
        ''' every read.
        ''' </summary>
        Public Overrides ReadOnly Property UserToken() As Providers.UserToken
            Get
                If _UserToken Is Nothing Then
                    _UserToken = New GartaNia.Fundamentals.Model.Providers.WebService.UserToken(Me)
                End If
                Return _UserToken
            End Get
        End Property
        ''' <summary>
        ''' SearchPreferences is built lazily and kept apart from Search, so reading it does not
        ''' create the Search sub-provider.
        ''' </summary>
        Public Overrides ReadOnly Property SearchPreferences() As Providers.Search.SearchPreferences
            Get
                If _SearchPreferences Is Nothing Then
                    _SearchPreferences = New GartaNia.Fundamentals.Model.Providers.WebService.SearchPreferences(Me)
                End If
                Return _SearchPreferences
            End Get
        End Property
        ''' <summary>
        ''' Cached SearchResult sub-provider; the first read pays the construction cost and later
        ''' reads reuse it.
        ''' </summary>
        Public Overrides ReadOnly Property SearchResult() As Providers.Search.SearchResult
            Get
                If _SearchResult Is Nothing Then
                    _SearchResult = New GartaNia.Fundamentals.Model.Providers.WebService.SearchResult(Me)
                End If
                Return _SearchResult
            End Get
        End Property
        ''' <summary>
        ''' SearchCriteria follows the same first-read construction and is returned as the stored
        ''' instance afterwards.
        ''' </summary>
        Public Overrides ReadOnly Property SearchCriteria() As Providers.Search.SearchCriteria
            Get
                If _SearchCriteria Is Nothing Then
                    _SearchCriteria = New GartaNia.Fundamentals.Model.Providers.WebService.SearchCriteria(Me)
                End If
                Return _SearchCriteria
            End Get
        End Property
        ''' <summary>
        ''' Webservice and WebService are the same namespace because Visual Basic names are not
        ''' case-sensitive.
        ''' </summary>
        Public Overrides ReadOnly Property SearchResultView() As Providers.SearchResultView
            Get
                If _SearchResultView Is Nothing Then
                    _SearchResultView = New GartaNia.Fundamentals.Model.Providers.Webservice.SearchResultView(Me)
                End If
                Return _SearchResultView
            End Get
        End Property
        ''' <summary>
        ''' SearchResultViewColumn is cached apart from SearchResultView, so each has its own
        ''' lifetime within this Provider.
        ''' </summary>
        Public Overrides ReadOnly Property SearchResultViewColumn() As Providers.SearchResultViewColumn
            Get
                If _SearchResultViewColumn Is Nothing Then
                    _SearchResultViewColumn = New GartaNia.Fundamentals.Model.Providers.WebService.SearchResultViewColumn(Me)
                End If
                Return _SearchResultViewColumn
            End Get
        End Property
        ''' <summary>
        ''' UserInformation is typed in the Providers.Users namespace and built from the WebService
        ''' implementation on first read.
        ''' </summary>
        Public Overrides ReadOnly Property UserInformation As Providers.Users.UserInformation
            Get
                If _UserInformation Is Nothing Then
                    _UserInformation = New GartaNia.Fundamentals.Model.Providers.WebService.UserInformation(Me)
                End If
                Return _UserInformation
            End Get
        End Property

        ''' <summary>
        ''' The short Webservice qualifier reaches the same namespace as the full WebService paths
        ''' above, since case is ignored.
        ''' </summary>
        Public Overrides ReadOnly Property DocumentVersion As Providers.DocumentVersion
            Get
                If _DocumentVersion Is Nothing Then
                    _DocumentVersion = New Webservice.DocumentVersion(Me)
                End If

                Return _DocumentVersion
            End Get
        End Property

        ''' <summary>
        ''' A separate sub-provider from DocumentVersion with its own field, so the two never share
        ''' an instance.
        ''' </summary>
        Public Overrides ReadOnly Property DocumentVersionForDocumentDataMove As Providers.DocumentVersionForDocumentDataMove
            Get
                If _DocumentVersionForDocumentDataMove Is Nothing Then
                    _DocumentVersionForDocumentDataMove = New Webservice.DocumentVersionForDocumentDataMove(Me)
                End If

                Return _DocumentVersionForDocumentDataMove
            End Get
        End Property

        ''' <summary>
        ''' DocumentStatus is built lazily from Me and cached; later reads return the same object.
        ''' </summary>
        Public Overrides ReadOnly Property DocumentStatus As Providers.DocumentStatus
            Get
                If _DocumentStatus Is Nothing Then
                    _DocumentStatus = New Webservice.DocumentStatus(Me)
                End If
                Return _DocumentStatus
            End Get
        End Property

        ''' <summary>
        ''' DocumentStatusProperty is held apart from DocumentStatus and built only when this
        ''' property is first read.
        ''' </summary>
        Public Overrides ReadOnly Property DocumentStatusProperty As Providers.DocumentStatusProperty
            Get
                If _DocumentStatusProperty Is Nothing Then
                    _DocumentStatusProperty = New Webservice.DocumentStatusProperty(Me)
                End If
                Return _DocumentStatusProperty
            End Get
        End Property

        ''' <summary>
        ''' Cached in its own field; built on first access and returned unchanged afterwards.
        ''' </summary>
        Public Overrides ReadOnly Property DocumentStatusPropertyDocumentStatus As Providers.DocumentStatusPropertyDocumentStatus
            Get
                If _DocumentStatusPropertyDocumentStatus Is Nothing Then
                    _DocumentStatusPropertyDocumentStatus = New Webservice.DocumentStatusPropertyDocumentStatus(Me)
                End If
                Return _DocumentStatusPropertyDocumentStatus
            End Get
        End Property

        ''' <summary>
        ''' DocumentDirection, built with the fully qualified WebService path, follows the same
        ''' single-instance rule.
        ''' </summary>
        Public Overrides ReadOnly Property DocumentDirection As Providers.DocumentDirection
            Get
                If _DocumentDirection Is Nothing Then
                    _DocumentDirection = New GartaNia.Fundamentals.Model.Providers.WebService.DocumentDirection(Me)
                End If
                Return _DocumentDirection
            End Get
        End Property

        ''' <summary>
        ''' PathElement sub-provider, created on demand with this Provider as owner and cached.
        ''' </summary>
        Public Overrides ReadOnly Property PathElement As Providers.PathElement
            Get
                If _PathElement Is Nothing Then
                    _PathElement = New Webservice.PathElement(Me)
                End If
                Return _PathElement
            End Get
        End Property

        ''' <summary>
        ''' Declared in the Providers.Indexing namespace; the instance built is
        ''' WebService.Indexing.DocumentIndexing.
        ''' </summary>
        Public Overrides ReadOnly Property DocumentIndexing As Providers.Indexing.DocumentIndexing
            Get
                If _DocumentIndexing Is Nothing Then
                    _DocumentIndexing = New GartaNia.Fundamentals.Model.Providers.WebService.Indexing.DocumentIndexing(Me)
                End If
                Return _DocumentIndexing
            End Get
        End Property

        ''' <summary>
        ''' UnusedIndexes shares the Indexing namespace with DocumentIndexing but has its own field
        ''' and instance.
        ''' </summary>
        Public Overrides ReadOnly Property UnusedIndexes As Providers.Indexing.UnusedIndexes
            Get
                If _UnusedIndexes Is Nothing Then
                    _UnusedIndexes = New GartaNia.Fundamentals.Model.Providers.WebService.Indexing.UnusedIndexes(Me)
                End If
                Return _UnusedIndexes
            End Get
        End Property

        ''' <summary>
        ''' Address is typed under Providers.Users, while the object built is WebService.Address,
        ''' constructed on first read.
        ''' </summary>
        Public Overrides ReadOnly Property Address() As Providers.Users.Address
            Get
                If _Address Is Nothing Then
                    _Address = New WebService.Address(Me)
                End If
                Return _Address
            End Get
        End Property

        ''' <summary>
        ''' EmailAddress is cached apart from Address, so reading one does not build the other.
        ''' </summary>
        Public Overrides ReadOnly Property EmailAddress() As Providers.Users.EmailAddress
            Get
                If _EmailAddress Is Nothing Then
                    _EmailAddress = New WebService.EmailAddress(Me)
                End If
                Return _EmailAddress
            End Get
        End Property

        ''' <summary>
        ''' Phone sub-provider under Providers.Users, created lazily with Me and reused afterwards.
        ''' </summary>
        Public Overrides ReadOnly Property Phone() As Providers.Users.Phone
            Get
                If _Phone Is Nothing Then
                    _Phone = New WebService.Phone(Me)
                End If
                Return _Phone
            End Get
        End Property

        ''' <summary>
        ''' AddressType is declared in the AddressBook namespace, unlike Address above, and is built
        ''' from WebService.AddressType.
        ''' </summary>
        Public Overrides ReadOnly Property AddressType() As Providers.AddressBook.AddressType
            Get
                If _AddressType Is Nothing Then
                    _AddressType = New WebService.AddressType(Me)
                End If
                Return _AddressType
            End Get
        End Property

        ''' <summary>
        ''' EmailAddressType is built on first read and kept in its own field.
        ''' </summary>
        Public Overrides ReadOnly Property EmailAddressType() As Providers.AddressBook.EmailAddressType
            Get
                If _EmailAddressType Is Nothing Then
                    _EmailAddressType = New WebService.EmailAddressType(Me)
                End If
                Return _EmailAddressType
            End Get
        End Property

        ''' <summary>
        ''' PhoneType follows the same lazy, single-instance rule as its AddressBook neighbours.
        ''' </summary>
        Public Overrides ReadOnly Property PhoneType() As Providers.AddressBook.PhoneType
            Get
                If _PhoneType Is Nothing Then
                    _PhoneType = New WebService.PhoneType(Me)
                End If
                Return _PhoneType
            End Get
        End Property

        ''' <summary>
        ''' PropertyProfile comes from the MicrosoftOfficeProperty namespace on both the declared
        ''' and the built side.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyProfile() As Providers.MicrosoftOfficeProperty.PropertyProfile
            Get
                If _PropertyProfile Is Nothing Then
                    _PropertyProfile = New GartaNia.Fundamentals.Model.Providers.WebService.MicrosoftOfficeProperty.PropertyProfile(Me)
                End If
                Return _PropertyProfile
            End Get
        End Property

        ''' <summary>
        ''' The brackets let the keyword Property serve as a member name; callers write
        ''' provider.Property.
        ''' </summary>
        Public Overrides ReadOnly Property [Property]() As Model.Providers.MicrosoftOfficeProperty.Property
            Get
                If _Property Is Nothing Then
                    _Property = New GartaNia.Fundamentals.Model.Providers.WebService.MicrosoftOfficeProperty.Property(Me)
                End If
                Return _Property
            End Get
        End Property

        ''' <summary>
        ''' DestinationLog is declared in the Providers.Email namespace and built as
        ''' WebService.Email.DestinationLog on first read.
        ''' </summary>
        Public Overrides ReadOnly Property DestinationLog As Providers.Email.DestinationLog
            Get
                If _DestinationLog Is Nothing Then
                    _DestinationLog = New GartaNia.Fundamentals.Model.Providers.WebService.Email.DestinationLog(Me)
                End If

                Return _DestinationLog
            End Get
        End Property

        ''' <summary>
        ''' Named Company but typed as CompanyPart; the field _Company holds the
        ''' WebService.CompanyPart built here.
        ''' </summary>
        Public Overrides ReadOnly Property Company As Providers.CompanyPart
            Get
                If _Company Is Nothing Then
                    _Company = New WebService.CompanyPart(Me)
                End If
                Return _Company
            End Get
        End Property

        ''' <summary>
        ''' Named Person but typed as PersonPart; built once from Me and cached in _Person.
        ''' </summary>
        Public Overrides ReadOnly Property Person As Providers.PersonPart
            Get
                If _Person Is Nothing Then
                    _Person = New WebService.PersonPart(Me)
                End If
                Return _Person
            End Get
        End Property


        ''' <summary>
        ''' DocumentStore sub-provider, created on demand and returned as the same instance on every
        ''' later read.
        ''' </summary>
        Public Overrides ReadOnly Property DocumentStore As Providers.DocumentStore
            Get
                If _DocumentStore Is Nothing Then
                    _DocumentStore = New WebService.DocumentStore(Me)
                End If

                Return _DocumentStore
            End Get
        End Property

        ''' <summary>
        ''' Item is declared in the Providers.Taxonomy namespace and built from
        ''' WebService.Taxonomy.Item.
        ''' </summary>
        Public Overrides ReadOnly Property Item As Providers.Taxonomy.Item
            Get
                If _Item Is Nothing Then
                    _Item = New WebService.Taxonomy.Item(Me)
                End If
                Return _Item
            End Get
        End Property

        ''' <summary>
        ''' TaxonomyType has its own field, separate from Item, and is built only when first read.
        ''' </summary>
        Public Overrides ReadOnly Property TaxonomyType As Providers.Taxonomy.TaxonomyType
            Get
                If _TaxonomyType Is Nothing Then
                    _TaxonomyType = New WebService.Taxonomy.TaxonomyType(Me)
                End If
                Return _TaxonomyType
            End Get
        End Property

        ''' <summary>
        ''' NotificationReminder is built lazily with Me; NotificationReminderLog below keeps a
        ''' separate instance.
        ''' </summary>
        Public Overrides ReadOnly Property NotificationReminder As Providers.NotificationReminder
            Get
                If _NotificationReminder Is Nothing Then
                    _NotificationReminder = New WebService.NotificationReminder(Me)
                End If
                Return _NotificationReminder
            End Get
        End Property

        ''' <summary>
        ''' Cached NotificationReminderLog sub-provider, constructed on first access.
        ''' </summary>
        Public Overrides ReadOnly Property NotificationReminderLog() As Providers.NotificationReminderLog
            Get
                If _NotificationReminderLog Is Nothing Then
                    _NotificationReminderLog = New WebService.NotificationReminderLog(Me)
                End If
                Return _NotificationReminderLog
            End Get
        End Property

        ''' <summary>
        ''' Notification sub-provider, created once per Provider and then reused.
        ''' </summary>
        Public Overrides ReadOnly Property Notification As Providers.Notification
            Get
                If _Notification Is Nothing Then
                    _Notification = New WebService.Notification(Me)
                End If
                Return _Notification
            End Get

        End Property

        ''' <summary>
        ''' Conversation follows the same pattern: the first read builds it, and later reads return
        ''' the stored object.
        ''' </summary>
        Public Overrides ReadOnly Property Conversation As Providers.Conversation
            Get
                If _Conversation Is Nothing Then
                    _Conversation = New WebService.Conversation(Me)
                End If
                Return _Conversation
            End Get
        End Property

        ''' <summary>
        ''' NotificationReference is kept apart from Notification, so each is built on its own first
        ''' read.
        ''' </summary>
        Public Overrides ReadOnly Property NotificationReference As Providers.NotificationReference
            Get
                If _NotificationReference Is Nothing Then
                    _NotificationReference = New WebService.NotificationReference(Me)
                End If
                Return _NotificationReference
            End Get
        End Property

        ''' <summary>
        ''' MostRecentlyUsed sub-provider, built lazily with this Provider as owner.
        ''' </summary>
        Public Overrides ReadOnly Property MostRecentlyUsed As Providers.MostRecentlyUsed
            Get
                If _MostRecentlyUsed Is Nothing Then
                    _MostRecentlyUsed = New WebService.MostRecentlyUsed(Me)
                End If
                Return _MostRecentlyUsed
            End Get
        End Property

        ''' <summary>
        ''' OrganizationalUnit is cached in its own field, independent of OrganizationHierachy at
        ''' the top of the class.
        ''' </summary>
        Public Overrides ReadOnly Property OrganizationalUnit As Providers.OrganizationalUnit
            Get
                If _OrganizationalUnit Is Nothing Then
                    _OrganizationalUnit = New WebService.OrganizationalUnit(Me)
                End If
                Return _OrganizationalUnit
            End Get
        End Property

        ''' <summary>
        ''' OrganizationalUnitFolder is built on first read and kept separate from
        ''' OrganizationalUnit.
        ''' </summary>
        Public Overrides ReadOnly Property OrganizationalUnitFolder As Providers.OrganizationalUnitFolder
            Get
                If _OrganizationalUnitFolder Is Nothing Then
                    _OrganizationalUnitFolder = New WebService.OrganizationalUnitFolder(Me)
                End If
                Return _OrganizationalUnitFolder
            End Get
        End Property

        ''' <summary>
        ''' Permission sub-provider, created on demand and returned as the same instance afterwards.
        ''' </summary>
        Public Overrides ReadOnly Property Permission As Providers.Permission
            Get
                If _Permission Is Nothing Then
                    _Permission = New WebService.Permission(Me)
                End If
                Return _Permission
            End Get
        End Property

        ''' <summary>
        ''' The brackets let the keyword Function serve as a member name, and the return type uses
        ''' the fully qualified Providers.Function.
        ''' </summary>
        Public Overrides ReadOnly Property [Function] As GartaNia.Fundamentals.Model.Providers.Function
            Get
                If _Function Is Nothing Then
                    _Function = New WebService.Function(Me)
                End If
                Return _Function
            End Get
        End Property

        ' Role is cached lazily; RoleForItemSearchEntry below keeps its own instance.
        Public Overrides ReadOnly Property Role As Providers.Role
            Get
                If _Role Is Nothing Then
                    _Role = New WebService.Role(Me)
                End If
                Return _Role
            End Get
        End Property

        ''' <summary>
        ''' RoleForItemSearchEntry has its own field and is built only when this property is first
        ''' read.
        ''' </summary>
        Public Overrides ReadOnly Property RoleForItemSearchEntry As Providers.RoleForItemSearchEntry
            Get
                If _RoleForItemSearchEntry Is Nothing Then
                    _RoleForItemSearchEntry = New WebService.RoleForItemSearchEntry(Me)
                End If
                Return _RoleForItemSearchEntry
            End Get
        End Property

        ''' <summary>
        ''' User is declared under Providers.Users and built as WebService.User, once per Provider.
        ''' </summary>
        Public Overrides ReadOnly Property User As Providers.Users.User
            Get
                If _User Is Nothing Then
                    _User = New WebService.User(Me)
                End If
                Return _User
            End Get
        End Property

        ''' <summary>
        ''' Group sub-provider, built on first read with Me and cached.
        ''' </summary>
        Public Overrides ReadOnly Property Group As Providers.Users.Group
            Get
                If _Group Is Nothing Then
                    _Group = New WebService.Group(Me)
                End If
                Return _Group
            End Get
        End Property

        ''' <summary>
        ''' Contact is declared in the AddressBook namespace and built from WebService.Contact on
        ''' demand.
        ''' </summary>
        Public Overrides ReadOnly Property Contact As Providers.AddressBook.Contact
            Get
                If _Contact Is Nothing Then
                    _Contact = New WebService.Contact(Me)
                End If
                Return _Contact
            End Get
        End Property


        ''' <summary>
        ''' CompanyPersonRelation is built lazily and kept apart from the Company and Person part
        ''' providers.
        ''' </summary>
        Public Overrides ReadOnly Property CompanyPersonRelation As Providers.AddressBook.CompanyPersonRelation
            Get
                If _CompanyPersonRelation Is Nothing Then
                    _CompanyPersonRelation = New WebService.CompanyPersonRelation(Me)
                End If
                Return _CompanyPersonRelation
            End Get
        End Property
        ''' <summary>
        ''' Cached once per Provider like its neighbours, returned under the AddressBook
        ''' ContactSearchResult type.
        ''' </summary>
        Public Overrides ReadOnly Property ContactSearchResult() As Providers.AddressBook.ContactSearchResult
            Get
                If _ContactSearchResult Is Nothing Then
                    ' The object built here is the AddressBook ContactSearchResult type itself,
                    ' constructed with Me, not a class from the WebService namespace.
                    _ContactSearchResult = New GartaNia.Fundamentals.Model.Providers.AddressBook.ContactSearchResult(Me)
                End If
                Return _ContactSearchResult
            End Get
        End Property

    End Class
End Namespace
