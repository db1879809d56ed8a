Namespace Model
    ''' <summary>
    ''' Properties over fields that Document declares and its callers read, which its other pieces
    ''' leave out.
    ''' </summary>
    Partial Public Class Document

        Public Property ParentFileIsLocked As Boolean
            Get
                Return _ParentFileIsLocked
            End Get
            Set(value As Boolean)
                _ParentFileIsLocked = value
            End Set
        End Property

        Public Property LinkedPicture As LinkedPicture
            Get
                Return _LinkedPicture
            End Get
            Set(value As LinkedPicture)
                _LinkedPicture = value
            End Set
        End Property

        Public Property Subjects As GartaNiaObjectList(Of Subject)
            Get
                Return _Subjects
            End Get
            Set(value As GartaNiaObjectList(Of Subject))
                _Subjects = value
            End Set
        End Property

        Public Property NotAskUserToSubscribeWhenContribute As Boolean
            Get
                Return _NotAskUserToSubscribeWhenContribute
            End Get
            Set(value As Boolean)
                _NotAskUserToSubscribeWhenContribute = value
            End Set
        End Property

        Public Property DailyMailParts As GartaNiaObjectList(Of MailList.DocumentMailListPart)
            Get
                Return _DailyMailParts
            End Get
            Set(value As GartaNiaObjectList(Of MailList.DocumentMailListPart))
                _DailyMailParts = value
            End Set
        End Property

        Public Property ArchivingAction As Integer
            Get
                Return _ArchivingAction
            End Get
            Set(value As Integer)
                _ArchivingAction = value
            End Set
        End Property

        Public Property IsAttachmentToNotJournalizedDailyMail As Boolean
            Get
                Return _IsAttachmentToNotJournalizedDailyMail
            End Get
            Set(value As Boolean)
                _IsAttachmentToNotJournalizedDailyMail = value
            End Set
        End Property

        Public Property PACReferenceId As Integer
            Get
                Return _PACReferenceId
            End Get
            Set(value As Integer)
                _PACReferenceId = value
            End Set
        End Property

        Public Property SkipRequestSigningForm As Boolean
            Get
                Return _SkipRequestSigningForm
            End Get
            Set(value As Boolean)
                _SkipRequestSigningForm = value
            End Set
        End Property

        Public Property AutomaticDiscardedDate As DateTime
            Get
                Return _AutomaticDiscardedDate
            End Get
            Set(value As DateTime)
                _AutomaticDiscardedDate = value
            End Set
        End Property

        Public Property SigningMessageId As Integer
            Get
                Return _SigningMessageId
            End Get
            Set(value As Integer)
                _SigningMessageId = value
            End Set
        End Property

        Public Property CurrencyId As Integer
            Get
                Return _CurrencyId
            End Get
            Set(value As Integer)
                _CurrencyId = value
            End Set
        End Property

        Public Property IsPDFProtected As Boolean
            Get
                Return _IsPDFProtected
            End Get
            Set(value As Boolean)
                _IsPDFProtected = value
            End Set
        End Property

        Public Property PublicAccessStatus As Enums.PublicAccessStatus
            Get
                Return _PublicAccessStatus
            End Get
            Set(value As Enums.PublicAccessStatus)
                _PublicAccessStatus = value
            End Set
        End Property

        Public Property UseAsSource As Boolean
            Get
                Return _UseAsSource
            End Get
            Set(value As Boolean)
                _UseAsSource = value
            End Set
        End Property

        Public Property IsDailyMail As Boolean
            Get
                Return _IsDailyMail
            End Get
            Set(value As Boolean)
                _IsDailyMail = value
            End Set
        End Property

        Public Property DateTaken As DateTime?
            Get
                Return _DateTaken
            End Get
            Set(value As DateTime?)
                _DateTaken = value
            End Set
        End Property

        Public Property IsInProcessSigning As Boolean
            Get
                Return _IsInProcessSigning
            End Get
            Set(value As Boolean)
                _IsInProcessSigning = value
            End Set
        End Property

        Public Property PublicAccess As Enums.PublicAccess
            Get
                Return _PublicAccess
            End Get
            Set(value As Enums.PublicAccess)
                _PublicAccess = value
            End Set
        End Property

        Public Property IsWriteProtected As Boolean
            Get
                Return _IsWriteProtected
            End Get
            Set(value As Boolean)
                _IsWriteProtected = value
            End Set
        End Property

        Public Property DeliveryType As Integer
            Get
                Return _DeliveryType
            End Get
            Set(value As Integer)
                _DeliveryType = value
            End Set
        End Property

        Public Property DocumentDirection As Enums.DocumentDirection
            Get
                Return _DocumentDirection
            End Get
            Set(value As Enums.DocumentDirection)
                _DocumentDirection = value
            End Set
        End Property

        Public Property OneDriveItem As OneDrive.PublishedToOneDriveItem
            Get
                Return _OneDriveItem
            End Get
            Set(value As OneDrive.PublishedToOneDriveItem)
                _OneDriveItem = value
            End Set
        End Property

        Public Property AgendaItemId As Integer
            Get
                Return _AgendaItemId
            End Get
            Set(value As Integer)
                _AgendaItemId = value
            End Set
        End Property

        Public Property IdentityValue As String
            Get
                Return _IdentityValue
            End Get
            Set(value As String)
                _IdentityValue = value
            End Set
        End Property

        Public Property VisitStatus As Web.VisitStatus
            Get
                Return _VisitStatus
            End Get
            Set(value As Web.VisitStatus)
                _VisitStatus = value
            End Set
        End Property

        Public Property IdentityContactId As Integer
            Get
                Return _IdentityContactId
            End Get
            Set(value As Integer)
                _IdentityContactId = value
            End Set
        End Property

        Public Property IdentityType As Integer
            Get
                Return _IdentityType
            End Get
            Set(value As Integer)
                _IdentityType = value
            End Set
        End Property

        Public Property Confidential As Boolean
            Get
                Return _Confidential
            End Get
            Set(value As Boolean)
                _Confidential = value
            End Set
        End Property

        Public Property CommentsVisitStatus As Web.VisitStatus
            Get
                Return _CommentsVisitStatus
            End Get
            Set(value As Web.VisitStatus)
                _CommentsVisitStatus = value
            End Set
        End Property

        Public Property AutomaticDiscardingCodeId As Integer
            Get
                Return _AutomaticDiscardingCodeId
            End Get
            Set(value As Integer)
                _AutomaticDiscardingCodeId = value
            End Set
        End Property

        Public Property SkipSigningMarkerEditor As Boolean
            Get
                Return _SkipSigningMarkerEditor
            End Get
            Set(value As Boolean)
                _SkipSigningMarkerEditor = value
            End Set
        End Property

        Public Property TableIdForLogging As Enums.TableId
            Get
                Return _TableIdForLogging
            End Get
            Set(value As Enums.TableId)
                _TableIdForLogging = value
            End Set
        End Property

        Public Property SigningRoleTypeId As Integer
            Get
                Return _SigningRoleTypeId
            End Get
            Set(value As Integer)
                _SigningRoleTypeId = value
            End Set
        End Property

        Public Property UserSubscribed As Boolean
            Get
                Return _UserSubscribed
            End Get
            Set(value As Boolean)
                _UserSubscribed = value
            End Set
        End Property

        Public Property AutomaticDiscardingState As Enums.DiscardingState
            Get
                Return _AutomaticDiscardingState
            End Get
            Set(value As Enums.DiscardingState)
                _AutomaticDiscardingState = value
            End Set
        End Property

        Public Property SuppressSettingDefaultValues As Boolean
            Get
                Return _SuppressSettingDefaultValues
            End Get
            Set(value As Boolean)
                _SuppressSettingDefaultValues = value
            End Set
        End Property

        Public Property AgendaItem As Agenda.AgendaItem
            Get
                Return _AgendaItem
            End Get
            Set(value As Agenda.AgendaItem)
                _AgendaItem = value
            End Set
        End Property

        Public Property Locked As Boolean
            Get
                Return _Locked
            End Get
            Set(value As Boolean)
                _Locked = value
            End Set
        End Property

        Public Property Discussed As Boolean
            Get
                Return _Discussed
            End Get
            Set(value As Boolean)
                _Discussed = value
            End Set
        End Property
    End Class
End Namespace
