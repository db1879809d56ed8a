' Supplies the state behind an email-import form: lazily created lists, admin-setting defaults,
' views of the current selection and values parsed from the first email body. A background worker
' fills the Outlook add-in tree and then ends the shared progress indicator. Most getters build
' their value on first read and keep it in a backing field, so later reads return the cached value
' even if the underlying data changes. The parent-node lookup is a chain: EmailBody feeds
' ParentTagFromEmail, which yields the id and type that ParentNodeFromEmailTag uses to load the
' node.
Imports System.Runtime.CompilerServices
Imports System.IO
Imports GartaNia.Client.Common.ImportOutlookMessages
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.License
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Interfaces
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Helpers
Imports GartaNia.Client.Common.ComposePdf
Imports GartaNia.Client.Infrastructure.Behaviour
Imports GartaNia.Fundamentals.Model.Email
Imports GartaNia.Fundamentals.Constants
Imports GartaNia.Client.Infrastructure

Partial Public Class ImportEMail
    Inherits Client.UserInterface.BaseClasses.SimpleFormBase

    ''' <summary>
    ''' BackgroundWorker raises DoWork on a worker thread, so the tree fill runs away from the UI
    ''' thread.
    ''' </summary>
    Private Sub LoadTreeBackGroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles LoadTreeBackGroundWorker.DoWork
        FillOutlookAddinTree()
    End Sub

    ''' <summary>
    ''' RunWorkerCompleted is raised whether DoWork returned normally or threw, so the progress
    ''' indicator is ended in both cases.
    ''' </summary>
    Private Sub LoadTreeBackGroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles LoadTreeBackGroundWorker.RunWorkerCompleted
        RunningProcess.EndIfProgressRunning()
    End Sub

#Region "Properties"

#Region "Private"

#End Region

#Region "Shared"
#End Region

    ''' <summary>
    ''' Created once and then reused, so EndIfProgressRunning acts on the same instance that was
    ''' shown while searching.
    ''' </summary>
    Public ReadOnly Property RunningProcess As GartaNia.Client.App.RunningProcess
        Get
            If _RunningProcess Is Nothing Then
                _RunningProcess = New GartaNia.Client.App.RunningProcess(Client.Label.GetLabel("@Search_Searching"), Nothing, True)
            End If
            Return _RunningProcess
        End Get
    End Property

    ''' <summary>
    ''' Never returns Nothing; an empty list is created on first read and kept.
    ''' </summary>
    Public ReadOnly Property AllAttachmentList As GartaNiaObjectList(Of OutlookDocumentAttachmentClass)
        Get
            If _AllAttachmentList Is Nothing Then
                _AllAttachmentList = New GartaNiaObjectList(Of OutlookDocumentAttachmentClass)
            End If
            Return _AllAttachmentList
        End Get
    End Property

    ''' <summary>
    ''' Returns the binding source's current item only when it is an OutlookDocumentEmail whose
    ''' Email is set; any other item, or no item, gives Nothing, so callers must check for it.
    ''' </summary>
    Private ReadOnly Property CurrentEmail As OutlookDocumentEmail
        Get
            If DocumentBindingSource.Current IsNot Nothing AndAlso TypeOf DocumentBindingSource.Current Is OutlookDocumentEmail AndAlso CType(DocumentBindingSource.Current, OutlookDocumentEmail).Email IsNot Nothing Then
                Return CType(DocumentBindingSource.Current, OutlookDocumentEmail)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' With SaveMessageCheckBox checked, only the current email's attachment children are used, and
    ''' the result is Nothing when no email is current; unchecked, the full AllAttachmentList is
    ''' returned.
    ''' </summary>
    Private ReadOnly Property CurrentAttachmentsList As GartaNiaObjectList(Of OutlookDocumentAttachmentClass)
        Get
            If SaveMessageCheckBox.Checked Then
                If CurrentEmail IsNot Nothing Then
                    Return CurrentEmail.GetTypedChildItems(Of OutlookDocumentAttachmentClass)()
                Else
                    Return Nothing
                End If
            Else
                Return AllAttachmentList
            End If
        End Get
    End Property

    ''' <summary>
    ''' Not cached: the list is regenerated on every read from the current attachments and compose
    ''' object, so it follows checkbox and selection changes.
    ''' </summary>
    Private ReadOnly Property CurrentAttachmentDataSourceList As GartaNiaObjectList(Of AttachmentDataSourceObject)
        Get
            Return GenerateAttachmentDataSourceList(CurrentAttachmentsList, CurrentComposePdfObject)
        End Get
    End Property

    Private ReadOnly Property Email As GartaNiaObjectList(Of Mail)
        Get
            If _Email Is Nothing Then
                _Email = New GartaNiaObjectList(Of Mail)
            End If
            Return _Email
        End Get
    End Property

    Public Property LdapException As Boolean
        Get
            Return _LdapException
        End Get
        Set(value As Boolean)
            _LdapException = value
        End Set
    End Property

    Public Property ErrorMessage As String
        Get
            Return _ErrorMessage
        End Get
        Set(value As String)
            _ErrorMessage = value
        End Set
    End Property

    Public Property [Error] As Exception
        Get
            Return _Error
        End Get
        Set(value As Exception)
            _Error = value
        End Set
    End Property

    Public Property IsSend As Boolean
        Get
            Return _IsSend
        End Get
        Set(value As Boolean)
            _IsSend = value
        End Set
    End Property

    ''' <summary>
    ''' Setting Nothing is allowed; the next read then replaces it with a new empty list, so readers
    ''' never see Nothing.
    ''' </summary>
    Public Property CheckedNodes As GartaNiaObjectList(Of NodeBase)
        Get
            If _CheckedNodes Is Nothing Then
                _CheckedNodes = New GartaNiaObjectList(Of NodeBase)
            End If
            Return _CheckedNodes
        End Get
        Set(value As GartaNiaObjectList(Of NodeBase))
            _CheckedNodes = value
        End Set
    End Property

    ''' <summary>
    ''' True when any checked node is a media FileFolder that is also a shortcut;
    ''' IsMediaFolderAmongCheckedNodes below drops the shortcut condition.
    ''' </summary>
    Private ReadOnly Property IsMediaFolderShortcutAmongCheckedNodes As Boolean
        Get
            Return CheckedNodes.Where(Function(o) TypeOf o Is GartaNia.Fundamentals.Model.Nodes.FileFolder AndAlso CType(o, GartaNia.Fundamentals.Model.Nodes.FileFolder).FolderType = GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Media AndAlso o.NodeKind = NodeKind.Shortcut).Count > 0
        End Get
    End Property

    Private Function IsMediaFolderAmongCheckedNodes() As Boolean
        Return CheckedNodes.Where(Function(o) TypeOf o Is GartaNia.Fundamentals.Model.Nodes.FileFolder AndAlso CType(o, GartaNia.Fundamentals.Model.Nodes.FileFolder).FolderType = GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Media).Count > 0
    End Function

    Private Function IsEmailFolderAmongCheckedNodes() As Boolean
        Return CheckedNodes.Where(Function(o) TypeOf o Is GartaNia.Fundamentals.Model.Nodes.FileFolder AndAlso CType(o, GartaNia.Fundamentals.Model.Nodes.FileFolder).FolderType = GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Email).Count > 0
    End Function

    Public ReadOnly Property NeedImportAttachmentsCB As GartaNiaObjectList(Of Boolean)
        Get
            If _NeedImportAttachmentsCB Is Nothing Then
                _NeedImportAttachmentsCB = New GartaNiaObjectList(Of Boolean)
            End If
            Return _NeedImportAttachmentsCB
        End Get
    End Property

    Public Property DocList As OutlookLocation
        Get
            Return _DocList
        End Get
        Set(value As OutlookLocation)
            _DocList = value
        End Set
    End Property

    Private Property IsLoaded As Boolean
        Get
            Return _IsLoaded
        End Get
        Set(value As Boolean)
            _IsLoaded = value
        End Set
    End Property

    Private Property TreeIsLoaded As Boolean
        Get
            Return _TreeIsLoaded
        End Get
        Set(value As Boolean)
            _TreeIsLoaded = value
        End Set
    End Property

    Private Property EventsEnabled As Boolean
        Get
            Return _EventsEnabled
        End Get
        Set(value As Boolean)
            _EventsEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Allowed document types are loaded once with all accessibilities; a Nothing result is
    ''' replaced by an empty list, which is cached so the Any checks below do not throw and no
    ''' reload is tried.
    ''' </summary>
    Private ReadOnly Property DocumentTypes As GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
        Get
            If _DocumentTypes Is Nothing Then
                _DocumentTypes = Fundamentals.Model.DocumentType.LoadAllAllowed(MyApplication.Provider, DocumentTypeAccessibility.All, True, Nothing)
                If _DocumentTypes Is Nothing Then
                    _DocumentTypes = New GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
                End If
            End If
            Return _DocumentTypes
        End Get
    End Property

    ''' <summary>
    ''' The field is set to 0 before the setting is read, so if CInt throws on a non-numeric value
    ''' the next read returns 0 without retrying. A setting of "12" gives 12 only when type 12 is
    ''' among DocumentTypes; otherwise 0.
    ''' </summary>
    Private ReadOnly Property DefaultDocumentTypeId As Integer
        Get
            If Not _DefaultDocumentTypeId.HasValue Then
                _DefaultDocumentTypeId = 0
                Dim documentTypeId As Integer = CInt(Settings.AllSettings(SettingEnum.DefaultEMailDocumentType).Value.ValueString(TypeSetting.AdminSetting, False))
                If DocumentTypes.Any(Function(o) o.DocumentTypeId = documentTypeId) Then
                    _DefaultDocumentTypeId = documentTypeId
                End If
            End If
            Return _DefaultDocumentTypeId.Value
        End Get
    End Property

    ''' <summary>
    ''' Same pattern as DefaultDocumentTypeId, using the email attachment setting: 0 unless the
    ''' configured id is an allowed document type.
    ''' </summary>
    Private ReadOnly Property DefaultAttachmentDocumentTypeId As Integer
        Get
            If Not _DefaultAttachmentDocumentTypeId.HasValue Then
                _DefaultAttachmentDocumentTypeId = 0
                Dim documentTypeId As Integer = CInt(Settings.AllSettings(SettingEnum.DefaultEMailAttachmentDocumentType).Value.ValueString(TypeSetting.AdminSetting, False))
                If DocumentTypes.Any(Function(o) o.DocumentTypeId = documentTypeId) Then
                    _DefaultAttachmentDocumentTypeId = documentTypeId
                End If
            End If
            Return _DefaultAttachmentDocumentTypeId.Value
        End Get
    End Property

    ''' <summary>
    ''' Same pattern again, for the daily-mail attachment setting.
    ''' </summary>
    Private ReadOnly Property DefaultDailyMailAttachmentDocumentTypeId As Integer
        Get
            If Not _DefaultDailyMailAttachmentDocumentTypeId.HasValue Then
                _DefaultDailyMailAttachmentDocumentTypeId = 0
                Dim documentTypeId As Integer = CInt(Settings.AllSettings(SettingEnum.DefaultDailyMailAttachmentDocumentType).Value.ValueString(TypeSetting.AdminSetting, False))
                If DocumentTypes.Any(Function(o) o.DocumentTypeId = documentTypeId) Then
                    _DefaultDailyMailAttachmentDocumentTypeId = documentTypeId
                End If
            End If
            Return _DefaultDailyMailAttachmentDocumentTypeId.Value
        End Get
    End Property

    Public Property ImagesPresentInAttachment As Boolean
        Get
            Return _ImagesPresentInAttachment
        End Get
        Set(value As Boolean)
            _ImagesPresentInAttachment = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as No and is then overwritten from the admin setting; if reading the setting throws,
    ''' No stays cached. The value is kept until ForceEMailAttachmentsToBeArchivedSeparatelyReset
    ''' clears it.
    ''' </summary>
    Private ReadOnly Property ForceEMailAttachmentsToBeArchivedSeparately As SettingDropDownItemNew
        Get
            If Not _ForceEMailAttachmentsToBeArchivedSeparately.HasValue Then
                _ForceEMailAttachmentsToBeArchivedSeparately = SettingDropDownItemNew.No
                _ForceEMailAttachmentsToBeArchivedSeparately = CType(Settings.AllSettings(SettingEnum.Archiving_ForceEMailAttachmentsToBeArchivedSeparately).Value, DropDownValueNew).Value(TypeSetting.AdminSetting)
            End If
            Return _ForceEMailAttachmentsToBeArchivedSeparately.Value
        End Get
    End Property

    ''' <summary>
    ''' Clearing the field makes the next read of the property load the setting again.
    ''' </summary>
    Private Sub ForceEMailAttachmentsToBeArchivedSeparatelyReset()
        _ForceEMailAttachmentsToBeArchivedSeparately = Nothing
    End Sub

    ''' <summary>
    ''' Not cached: every read calls LoadAll again.
    ''' </summary>
    Public ReadOnly Property OutlookExclusions As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Outlook.OutlookExclusion)
        Get
            Return GartaNia.Fundamentals.Model.Outlook.OutlookExclusion.LoadAll(MyApplication.Provider)
        End Get
    End Property

    Public Property ValidationAllowed As Boolean
        Get
            Return _ValidationAllowed
        End Get
        Set(value As Boolean)
            _ValidationAllowed = value
        End Set
    End Property

    ''' <summary>
    ''' True when at least one attachment's extension, read through attachment(False), is supported
    ''' for daily mail; the loop checks all attachments without stopping early. An empty list gives
    ''' False.
    ''' </summary>
    Private ReadOnly Property DailyMailAllowed As Boolean
        Get
            Dim allowed As Boolean
            If AllAttachmentList IsNot Nothing AndAlso AllAttachmentList.Count > 0 Then
                For Each attachment As OutlookDocumentAttachmentClass In AllAttachmentList
                    If Fundamentals.Model.Document.IsExtensionSupportedForDailyMail(attachment(False).Extension) Then
                        allowed = True
                    End If
                Next
            End If
            Return allowed
        End Get
    End Property

    Private ReadOnly Property DailyMailNodeSelected As Boolean
        Get
            Return CheckedNodes.Where(Function(o) o.IsDailyMailNode).Count > 0
        End Get
    End Property

    Private ReadOnly Property EmailBody As String
        Get
            ' Filled from the first Mail only; a missing mail or a Nothing body is stored as
            ' String.Empty, so once read the value no longer follows changes to Email.
            If _EmailBody Is Nothing Then
                If Email IsNot Nothing AndAlso Email.Count > 0 Then
                    _EmailBody = Email(0).Body
                End If
                If _EmailBody Is Nothing Then
                    _EmailBody = String.Empty
                End If
            End If
            Return _EmailBody
        End Get
    End Property

    ''' <summary>
    ''' Only a non-Nothing result is cached; if GetParentTag returns Nothing, the body is parsed
    ''' again on the next read.
    ''' </summary>
    Private ReadOnly Property ParentTagFromEmail As String
        Get
            If _ParentTagFromEmail Is Nothing Then
                _ParentTagFromEmail = GartaNia.Fundamentals.Model.Email.Email.GetParentTag(EmailBody)
            End If
            Return _ParentTagFromEmail
        End Get
    End Property

    ''' <summary>
    ''' 0 when the body carries no tag, so callers can treat 0 as no parent.
    ''' </summary>
    Private ReadOnly Property ParentIdFromEmailTag As Integer
        Get
            If Not _ParentIdFromEmailTag.HasValue Then
                If Not String.IsNullOrEmpty(ParentTagFromEmail) Then
                    _ParentIdFromEmailTag = GartaNia.Fundamentals.Model.Email.Email.GetParentId(ParentTagFromEmail)
                Else
                    _ParentIdFromEmailTag = 0
                End If
            End If
            Return _ParentIdFromEmailTag.Value
        End Get
    End Property

    ''' <summary>
    ''' NodeType.None marks the no-tag case, matching the 0 id above.
    ''' </summary>
    Private ReadOnly Property ParentTypeFromEmailTag As NodeType
        Get
            If Not _ParentTypeFromEmailTag.HasValue Then
                If Not String.IsNullOrEmpty(ParentTagFromEmail) Then
                    _ParentTypeFromEmailTag = GartaNia.Fundamentals.Model.Email.Email.GetParentType(ParentTagFromEmail)
                Else
                    _ParentTypeFromEmailTag = NodeType.None
                End If
            End If
            Return _ParentTypeFromEmailTag.Value
        End Get
    End Property

    ''' <summary>
    ''' A load is attempted only when a tag exists; without one this stays Nothing. A Nothing load
    ''' result is not cached, so the load is repeated on the next read.
    ''' </summary>
    Private ReadOnly Property ParentNodeFromEmailTag As NodeBase
        Get
            If _ParentNodeFromEmailTag Is Nothing AndAlso Not String.IsNullOrEmpty(ParentTagFromEmail) Then
                _ParentNodeFromEmailTag = NodeBase.LoadByIdAndType(MyApplication.Provider, ParentIdFromEmailTag, ParentTypeFromEmailTag, False)
            End If
            Return _ParentNodeFromEmailTag
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Shared, so clearing the license cache affects every instance; the lock on ObjectAtLock keeps
    ''' this from interleaving with other code that locks the same object.
    ''' </summary>
    Public Shared Sub ClearLicenseCash()
        SyncLock ObjectAtLock
            _License = Nothing
        End SyncLock
    End Sub

End Class
