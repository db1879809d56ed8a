Namespace Model.Users

    Partial Public Class User

#Region "Data of the user's row"

        ''' <summary>The help-desk type of the user (0 none).</summary>
        Public Property HDType As Integer
        ''' <summary>True when another user substitutes for this one.</summary>
        Public Property SubstitutionDefined As Boolean
        Public Property FailedAttemptsCount As Integer
        Public Property Deleted As Boolean

        ''' <summary>The stored password hash, compared through ScryptEncoder; never a password in clear.</summary>
        Public Property Password As String
        ''' <summary>The salt appended to a password before it is hashed.</summary>
        Public Property Salt As String

        Public Property PasswordExpireDateBytblUser As DateTime
        Public Property PasswordExpireIntBytblUser As Integer
        Public Property CountOfDaysBeforeExpire As Integer
        Public Property PasswordExpireDateAndDelayToExpireBytblAlert As Integer

#End Region

#Region "Data of the user's connection"

        ''' <summary>The first ping of the user's current connection.</summary>
        Public Property LoginTime As DateTime
        Public Property LastPingTime As DateTime
        ''' <summary>The address the user connects from, as the number the database holds.</summary>
        Public Property IP As Long

#End Region

#Region "Picture and phone"

        Public Property HasLinkedPicture As Boolean
        Public Property MobileNumber As String

        Private _LinkedPicture As LinkedPicture

        ''' <summary>
        ''' The user's picture; loaded on first read when HasLinkedPicture, else Nothing.
        ''' </summary>
        Public Property LinkedPicture As LinkedPicture
            Get
                If _LinkedPicture Is Nothing AndAlso HasLinkedPicture AndAlso Provider IsNot Nothing Then
                    _LinkedPicture = LinkedPicture.LoadByRecordId(Provider, TableId.Users, UserId)
                End If
                Return _LinkedPicture
            End Get
            Set(value As LinkedPicture)
                _LinkedPicture = value
            End Set
        End Property

#End Region

#Region "Manager"

        Private _Manager As User

        ''' <summary>The user's manager (ManagerId), loaded on first read; Nothing without one.</summary>
        Public ReadOnly Property Manager As User
            Get
                If _Manager Is Nothing AndAlso ManagerId > 0 AndAlso Provider IsNot Nothing Then
                    _Manager = User.LoadById(Provider, ManagerId)
                End If
                Return _Manager
            End Get
        End Property

        ''' <summary>The manager's display name; empty without a manager.</summary>
        Public ReadOnly Property ManagerName As String
            Get
                If Manager Is Nothing Then Return String.Empty
                Return Manager.DisplayName
            End Get
        End Property

#End Region

#Region "Parts and conversations"

        Private _Parts As GartaNiaObjectList(Of Model.Part.Part)

        ''' <summary>
        ''' The parts (linked records) of the user; loaded on first read when lazyLoad.
        ''' </summary>
        Public Property Parts(Optional ByVal lazyLoad As Boolean = True) As GartaNiaObjectList(Of Model.Part.Part)
            Get
                If _Parts Is Nothing AndAlso lazyLoad AndAlso Provider IsNot Nothing Then
                    _Parts = Provider.Part.LoadByParent(UserId, TableId.Users)
                End If
                If _Parts Is Nothing Then _Parts = New GartaNiaObjectList(Of Model.Part.Part)
                Return _Parts
            End Get
            Set(value As GartaNiaObjectList(Of Model.Part.Part))
                _Parts = value
            End Set
        End Property

        ''' <summary>The conversation entries of the user; loaded by the provider when asked for.</summary>
        Public Property ConversationItems As GartaNiaObjectList(Of Model.ConversationV2.Conversation)

#End Region

#Region "Shared"

        ''' <summary>The colour a disabled user or group is shown in.</summary>
        Public Shared ReadOnly Property DisabledColor As System.Drawing.Color
            Get
                Return System.Drawing.SystemColors.GrayText
            End Get
        End Property

        Public Shared Function LoadUsersByUserIdList(ByVal provider As Provider, ByVal userIdList As String) As GartaNiaObjectList(Of User)
            Return provider.User.LoadUsersByUserIdList(userIdList)
        End Function

        ''' <summary>The CPR number of the user; logViewCpr logs that it was read.</summary>
        Public Shared Function LoadCpr(ByVal provider As Provider, ByVal userId As Integer, ByVal logViewCpr As Boolean) As String
            Return provider.User.LoadCpr(userId, logViewCpr)
        End Function

#End Region

        ''' <summary>
        ''' The validation the user signs with for the signing type, as Contact.GetAccountValidationType:
        ''' document signing uses ValidationType; bulk signing sets AccountValidationSetting to
        ''' DigitalValidationType and returns its security level.
        ''' </summary>
        Public Function GetAccountValidationType(ByVal SigningType As SigningEnums.SigningType, ByRef AccountValidationSetting As Integer) As Integer
            Select Case SigningType
                Case SigningEnums.SigningType.DocumentSigning
                    Return ValidationType
                Case SigningEnums.SigningType.BulkSigning, SigningEnums.SigningType.BulkOverviewSigning
                    AccountValidationSetting = DigitalValidationType
                    Return Model.Signing.Signer.ConvertSettingToSecurityLevelType(DigitalValidationType, SigningType)
            End Select
            Return 0
        End Function

    End Class

End Namespace
