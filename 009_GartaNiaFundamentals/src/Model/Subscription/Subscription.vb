' Holds one subscription to a record, identified by RecordId and TableId. It carries per-area
' flags, e-mail schedule settings and the list of subscribed users, and hands every load, save and
' delete to provider.Subscription. The shared Load functions check the provider and return what
' the provider builds, while Save and SaveMultiple copy a returned id back onto the instance. The
' users list is loaded lazily through SubscriptionUser on first read and then cached. ToXml and
' FromXml carry the same fields as attributes plus a nested subscriptionUsers list, and two shared
' helpers shift an "H:m" time string between UTC and local clock time.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers
Imports System.Text

Namespace Model.Subscription
	''' <summary>
	''' Outside this assembly, instances come only from Create, the Load functions and FromXml,
	''' because the constructor is Friend. The base class Provider is the gateway for all
	''' persistence.
	''' </summary>
	Public Class Subscription
		Inherits GartaNiaObject

#Region "Data"
		Private _SubscriptionId As Integer
		Public Property SubscriptionId() As Integer
			Get
				Return Me._SubscriptionId
			End Get
			Set(value As Integer)
				_SubscriptionId = value
			End Set
		End Property

        Private _OwnerId As Integer
        Public Property OwnerId() As Integer
            Get
                Return Me._OwnerId
            End Get
            Set(value As Integer)
                _OwnerId = value
            End Set
        End Property

        Private _OwnerDisplayName As String
        Public Property OwnerDisplayName() As String
            Get
                Return Me._OwnerDisplayName
            End Get
            Set(value As String)
                _OwnerDisplayName = value
            End Set
        End Property

        Private _RecordId As Integer
		Public Property RecordId() As Integer
			Get
				Return Me._RecordId
			End Get
			Set(value As Integer)
				_RecordId = value
			End Set
		End Property

		Private _TableId As Enums.TableId
		Public Property TableId() As Enums.TableId
			Get
				Return Me._TableId
			End Get
			Set(value As Enums.TableId)
				_TableId = value
			End Set
		End Property

		Private _ProjectManagement As Boolean = False
		Public Property ProjectManagement() As Boolean
			Get
				Return Me._ProjectManagement
			End Get
			Set(value As Boolean)
				_ProjectManagement = value
			End Set
		End Property

		Private _ProjectProperties As Boolean = False
		Public Property ProjectProperties() As Boolean
			Get
				Return Me._ProjectProperties
			End Get
			Set(value As Boolean)
				_ProjectProperties = value
			End Set
		End Property

		Private _ProjectNotes As Boolean = False
		Public Property ProjectNotes() As Boolean
			Get
				Return Me._ProjectNotes
			End Get
			Set(value As Boolean)
				_ProjectNotes = value
			End Set
		End Property

		Private _ProjectPermissions As Boolean = False
		Public Property ProjectPermissions() As Boolean
			Get
				Return Me._ProjectPermissions
			End Get
			Set(value As Boolean)
				_ProjectPermissions = value
			End Set
		End Property

        ''' <summary>
        ''' Document management is the only area flag that starts as True; the other six start as
        ''' False, so a new subscription covers document management alone until changed.
        ''' </summary>
        Private _DocumentManagement As Boolean = True
        Public Property DocumentManagement() As Boolean
            Get
                Return Me._DocumentManagement
            End Get
            Set(value As Boolean)
                _DocumentManagement = value
            End Set
        End Property

        Private _DocumentProperties As Boolean = False
        Public Property DocumentProperties() As Boolean
            Get
                Return Me._DocumentProperties
            End Get
            Set(value As Boolean)
                _DocumentProperties = value
            End Set
        End Property

        Private _DocumentNotes As Boolean = False
        Public Property DocumentNotes() As Boolean
            Get
                Return Me._DocumentNotes
            End Get
            Set(value As Boolean)
                _DocumentNotes = value
            End Set
        End Property

        ''' <summary>
        ''' Default e-mail model for a new instance; FromXml overwrites it with whatever integer the
        ''' element holds.
        ''' </summary>
        Private _EmailModel As EmailModel = EmailModel.AllWithSubscription
		Public Property EmailModel() As EmailModel
			Get
				Return Me._EmailModel
			End Get
			Set(value As EmailModel)
				_EmailModel = value
			End Set
		End Property

		Private _EmailDay As Day
		Public Property EmailDay() As Day
			Get
				Return Me._EmailDay
			End Get
			Set(value As Day)
				_EmailDay = value
			End Set
		End Property

		Private _EmailTime As String
		Public Property EmailTime() As String
			Get
				Return Me._EmailTime
			End Get
			Set(value As String)
				_EmailTime = value
			End Set
		End Property

		Private _Name As String
		Public Property Name() As String
			Get
				Return Me._Name
			End Get
			Set(value As String)
				_Name = value
			End Set
		End Property

        Private _FileParentId As Integer = 0
        Public Property FileParentId() As Integer
            Get
                Return Me._FileParentId
            End Get
            Set(value As Integer)
                _FileParentId = value
            End Set
        End Property

        Private _FileParentType As NodeType = NodeType.Root
        Public Property FileParentType() As NodeType
            Get
                Return Me._FileParentType
            End Get
            Set(value As NodeType)
                _FileParentType = value
            End Set
        End Property

        ''' <summary>
        ''' Backing list shared by the loading property and SubscriptionUsersWithoutLoad; it stays
        ''' Nothing until loaded or assigned.
        ''' </summary>
        Private _SubscriptionUsers As GartaNiaObjectList(Of SubscriptionUser)
        ''' <summary>
        ''' Set after the first provider load or by the no-load setter, so a load that returned
        ''' Nothing is not repeated on every read.
        ''' </summary>
        Private WasLoadedSubscriptionUsers As Boolean = False
        Public Property SubscriptionUsers() As GartaNiaObjectList(Of SubscriptionUser)
            Get
                ' Loads at most once and only for a saved subscription: with SubscriptionId 0, as
                ' after Create, no provider call is made.
                If Me._SubscriptionUsers Is Nothing AndAlso Me.SubscriptionId > 0 AndAlso WasLoadedSubscriptionUsers = False Then
                    Me._SubscriptionUsers = SubscriptionUser.LoadBySubscriptionId(Me.Provider, Me.SubscriptionId)
                    WasLoadedSubscriptionUsers = True
                End If
                ' Falls back to an empty list so callers can iterate without a null check. That
                ' list is kept in the field, so later reads return the same instance and never
                ' load, even if SubscriptionId becomes positive afterwards.
                If Me._SubscriptionUsers Is Nothing Then
                    Me._SubscriptionUsers = New GartaNiaObjectList(Of SubscriptionUser)()
                End If
                Return Me._SubscriptionUsers
            End Get
            Set(value As GartaNiaObjectList(Of SubscriptionUser))
                Me._SubscriptionUsers = value
            End Set
        End Property

        ''' <summary>
        ''' Gives raw access to the field: the getter can return Nothing and never calls the
        ''' provider. The setter marks the list as loaded, so the loading getter will not replace
        ''' it.
        ''' </summary>
        Public Property SubscriptionUsersWithoutLoad() As GartaNiaObjectList(Of SubscriptionUser)
            Get
                Return Me._SubscriptionUsers
            End Get
            Set(value As GartaNiaObjectList(Of SubscriptionUser))
                Me._SubscriptionUsers = value
                WasLoadedSubscriptionUsers = True
            End Set
        End Property

        Public ReadOnly Property SubsciptionUsersString() As String
            Get
                ' Appends "name; " per usable user, so users A and B give "A; B; " with a trailing
                ' separator, and an empty list gives an empty string.
                Dim result As String = String.Empty
                ' Goes through the loading getter, so reading this text can trigger the provider
                ' query.
                For Each user As SubscriptionUser In Me.SubscriptionUsers
                    ' An entry with no object or no provider is reported through the web service
                    ' tracker and left out of the text. An entry with an empty UserName is logged
                    ' through its own provider and also left out.
                    If user Is Nothing OrElse user.Provider Is Nothing Then
                        Providers.WebService.Provider.Track("Debug exception: 89663 empty User or User.Provider in SubsciptionUsersString")
                    ElseIf String.IsNullOrEmpty(user.UserName) Then
                        Log.LogException.LogFromClient(user.Provider, "Debug exception: 89663 empty UserName in SubsciptionUsersString", False)
                    Else
                        result = result & user.UserName.ToString() & "; "
                    End If
                Next
                Return result
            End Get
        End Property

#End Region
#Region "Load, Save, Delete"

        ''' <summary>
        ''' Only sets the target record; SubscriptionId stays 0 until Save, which also keeps
        ''' SubscriptionUsers from loading.
        ''' </summary>
        Public Shared Function Create(provider As GartaNia.Fundamentals.Model.Provider, recordId As Integer, tableId As Enums.TableId) As Subscription
            Dim subscription = New Subscription(provider)
            subscription.RecordId = recordId
            subscription.TableId = tableId
            Return subscription
        End Function

        Public Shared Function LoadById(provider As GartaNia.Fundamentals.Model.Provider, subscriptionId As Integer) As Subscription
            ' An id of 0 yields Nothing before any check, even with a null provider; negative ids
            ' throw after the provider check.
            If subscriptionId = 0 Then
                Return Nothing
            End If
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If subscriptionId <= 0 Then
                Throw New ArgumentOutOfRangeException("subscriptionId", subscriptionId, "The parameter has the value of 0 or below")
            End If
            Return provider.Subscription.LoadById(subscriptionId)
        End Function

		''' <summary>
		''' recordId and tableId pass through unchecked; only the provider argument is validated.
		''' </summary>
		Public Shared Function LoadByObject(provider As GartaNia.Fundamentals.Model.Provider, recordId As Integer, tableId As Enums.TableId) As Subscription
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.Subscription.LoadByObject(recordId, tableId)
		End Function

        Public Shared Function LoadAll(provider As GartaNia.Fundamentals.Model.Provider) As GartaNiaObjectList(Of Subscription)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Subscription.LoadAll()
        End Function

		Public Shared Function LoadAllByObject(provider As GartaNia.Fundamentals.Model.Provider, recordId As Integer, tableId As Enums.TableId) As GartaNiaObjectList(Of Subscription)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.Subscription.LoadAllByObject(recordId, tableId)
		End Function

        Public Shared Function LoadReadyToSendMessage(provider As GartaNia.Fundamentals.Model.Provider) As GartaNiaObjectList(Of Subscription)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Subscription.LoadReadyToSendMessage()
        End Function

        ''' <summary>
        ''' The provider's result is returned as is; -1 leaves SubscriptionId unchanged, and any
        ''' other value becomes the new id.
        ''' </summary>
        Public Function Save() As Integer
            Dim id As Integer = Me.Provider.Subscription.Save(Me)
            If id <> -1 Then
                Me.SubscriptionId = id
            End If
            Return id
        End Function

        ''' <summary>
        ''' listOfIds goes to the provider as raw text without parsing; the id handling matches
        ''' Save.
        ''' </summary>
        Public Function SaveMultiple(listOfIds As String) As Integer
            Dim id As Integer = Me.Provider.Subscription.SaveMultiple(Me, listOfIds)
            If id <> -1 Then
                Me.SubscriptionId = id
            End If
            Return id
        End Function

        ''' <summary>
        ''' Overrides the base member with no action, so this call never refreshes a Subscription
        ''' from the store.
        ''' </summary>
        Public Overrides Sub Reload()

        End Sub

        ''' <summary>
        ''' An ownerId of 0 returns Nothing rather than a list, so callers must check for Nothing;
        ''' negative ids are passed on to the provider.
        ''' </summary>
        Public Shared Function LoadByOwnerId(provider As GartaNia.Fundamentals.Model.Provider, ownerId As Integer) As GartaNiaObjectList(Of Subscription)
            If ownerId = 0 Then
                Return Nothing
            End If
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Subscription.LoadByOwnerId(ownerId)
        End Function

#End Region

#Region "Serialising to XML"

        ''' <summary>
        ''' Reads backing fields instead of properties, so serialising never triggers the lazy user
        ''' load, and the nested subscriptionUsers list is written only when already in memory. Enum
        ''' values are written as integers.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "subscriptionId", Me._SubscriptionId)
            SetAttribute(element, "ownerId", Me._OwnerId)
            SetAttribute(element, "recordId", Me._RecordId)
            SetAttribute(element, "tableId", CInt(Me._TableId))
            SetAttribute(element, "projectManagement", Me._ProjectManagement)
            SetAttribute(element, "projectNotes", Me._ProjectNotes)
            SetAttribute(element, "projectPermissions", Me._ProjectPermissions)
            SetAttribute(element, "projectProperties", Me._ProjectProperties)
            SetAttribute(element, "documentManagement", Me._DocumentManagement)
            SetAttribute(element, "documentNotes", Me._DocumentNotes)
            SetAttribute(element, "documentProperties", Me._DocumentProperties)
            SetAttribute(element, "emailModel", CInt(Me._EmailModel))
            SetAttribute(element, "emailDay", CInt(Me._EmailDay))
            SetAttribute(element, "emailTime", Me._EmailTime)
            SetAttribute(element, "name", Me._Name)
            SetAttribute(element, "ownerDisplayName", Me._OwnerDisplayName)

            If Me._SubscriptionUsers IsNot Nothing Then
                Me._SubscriptionUsers.ToXml(element, "subscriptionUsers")
            End If
            SetAttribute(element, "fileParentId", Me._FileParentId)
            SetAttribute(element, "fileParentType", CInt(Me._FileParentType))
            Return element
        End Function


        ''' <summary>
        ''' Reads the same attribute names ToXml writes and casts the integers back to the enum
        ''' types with CType, which accepts values outside the defined members.
        ''' </summary>
        Public Shared Function FromXml(provider As GartaNia.Fundamentals.Model.Provider, currentElement As XmlElement) As Subscription
            Dim result = New Subscription(provider)
            With result
                .SubscriptionId = GetInteger(currentElement, "subscriptionId")
                .OwnerId = GetInteger(currentElement, "ownerId")
                .RecordId = GetInteger(currentElement, "recordId")
                .TableId = CType(GetInteger(currentElement, "tableId"), Enums.TableId)
                .ProjectManagement = GetBoolean(currentElement, "projectManagement")
                .ProjectNotes = GetBoolean(currentElement, "projectNotes")
                .ProjectPermissions = GetBoolean(currentElement, "projectPermissions")
                .ProjectProperties = GetBoolean(currentElement, "projectProperties")
                .DocumentManagement = GetBoolean(currentElement, "documentManagement")
                .DocumentNotes = GetBoolean(currentElement, "documentNotes")
                .DocumentProperties = GetBoolean(currentElement, "documentProperties")
                .EmailModel = CType(GetInteger(currentElement, "emailModel"), Enums.EmailModel)
                .EmailDay = CType(GetInteger(currentElement, "emailDay"), Enums.Day)
                .EmailTime = GetString(currentElement, "emailTime")
                .Name = GetString(currentElement, "name")
                .OwnerDisplayName = GetString(currentElement, "ownerDisplayName")
                ' Uses the loading setter, which leaves the loaded flag unset. If this yields
                ' Nothing and SubscriptionId is positive, a later read of SubscriptionUsers
                ' queries the provider.
                .SubscriptionUsers = GartaNiaObjectList(Of SubscriptionUser).FromXml(provider.SubscriptionUser, currentElement, "subscriptionUsers")
                ' The file parent attributes are optional; without them FileParentId and
                ' FileParentType keep their defaults of 0 and Root.
                If currentElement.Attributes("fileParentId") IsNot Nothing Then
                    .FileParentId = GetInteger(currentElement, "fileParentId")
                End If
                If currentElement.Attributes("fileParentType") IsNot Nothing Then
                    .FileParentType = CType(GetInteger(currentElement, "fileParentType"), NodeType)
                End If
            End With
            Return result
        End Function

#End Region
#Region "Delete"
		''' <summary>
		''' Uses the current SubscriptionId, so an instance that was never saved passes 0 to the
		''' provider.
		''' </summary>
		Public Sub Delete()
			Me.Provider.Subscription.Delete(Me.SubscriptionId)
		End Sub

		Public Shared Sub DeleteByObject(provider As GartaNia.Fundamentals.Model.Provider, recordId As Integer, tableId As Enums.TableId)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			provider.Subscription.DeleteByObject(recordId, tableId)
		End Sub

#End Region
#Region "Clone"
		''' <summary>
		''' Shadows the base Clone to return the typed result; a call made through a GartaNiaObject
		''' reference still reaches the base method.
		''' </summary>
		Public Shadows Function Clone() As Subscription

			Return CType(MyBase.Clone(), Subscription)
		End Function

#End Region
#Region "GetSubscriptionIdByObjectAndSubscribedUserId"

        ''' <summary>
        ''' For a recordId of 0 or less, or a table other than Projects or Documents, the problem
        ''' goes to LogException.ThrowDebugExceptionFromClient and the function then returns 0
        ''' without calling the provider. subscribedUserId is not checked.
        ''' </summary>
        Public Shared Function GetSubscriptionIdByObjectAndSubscribedUserId(provider As GartaNia.Fundamentals.Model.Provider, recordId As Integer, tableId As Enums.TableId, subscribedUserId As Integer) As Integer
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If recordId <= 0 Then
                Log.LogException.ThrowDebugExceptionFromClient(provider, "Wrong argument recordId", False)
                Return 0
            End If
            Select Case tableId
                ' An empty case on purpose: Projects and Documents leave the Select and reach the
                ' provider call.
                Case Enums.TableId.Projects, Enums.TableId.Documents
                Case Else
                    Log.LogException.ThrowDebugExceptionFromClient(provider, "Wrong argument tableId", False)
                    Return 0
            End Select

            Return provider.Subscription.GetSubscriptionIdByObjectAndSubscribedUserId(recordId, tableId, subscribedUserId)

        End Function

#End Region
        ''' <summary>
        ''' Builds a time on today's UTC date from the hour and minute. The DateTime has Unspecified
        ''' kind, which ToLocalTime treats as UTC, so "14:30" on a machine at UTC+2 gives "16:30".
        ''' </summary>
        Public Shared Function EmailTimeToLocalTime(ByVal utcTime As String) As String
            ' Null or empty input is returned unchanged.
            If String.IsNullOrEmpty(utcTime) Then
                Return utcTime
            End If

            Try
                ' Only the first two colon-separated parts are used, so seconds are dropped. Input
                ' with no colon, a non-numeric part, an hour above 23 or a minute above 59 throws,
                ' and the catch returns the input unchanged.
                Dim ret As Date = (New DateTime(Date.Now.ToUniversalTime().Year, Date.Now.ToUniversalTime().Month, Date.Now.ToUniversalTime().Day, CInt(utcTime.Split(CChar(":"))(0)), CInt(utcTime.Split(CChar(":"))(1)), 0)).ToLocalTime()

                ' D2 pads each part, so a result of 9 hours 5 minutes is written as "09:05".
                Return ret.Hour.ToString("D2") & ":" & ret.Minute.ToString("D2")
            Catch ex As Exception
                Return utcTime
            End Try
        End Function

        ''' <summary>
        ''' Works as the reverse of EmailTimeToLocalTime: ToUniversalTime treats the Unspecified
        ''' DateTime as local, so "16:30" at UTC+2 gives "14:30". Today's UTC date is used, which
        ''' decides whether daylight saving applies to the shift.
        ''' </summary>
        Public Shared Function EmailTimeFromLocalTime(ByVal localTime As String) As String
            If String.IsNullOrEmpty(localTime) Then
                Return localTime
            End If
            Try
                Dim ret As Date = (New DateTime(Date.Now.ToUniversalTime().Year, Date.Now.ToUniversalTime().Month, Date.Now.ToUniversalTime().Day, CInt(localTime.Split(CChar(":"))(0)), CInt(localTime.Split(CChar(":"))(1)), 0)).ToUniversalTime()
                Return ret.Hour.ToString("D2") & ":" & ret.Minute.ToString("D2")
            Catch ex As Exception
                Return localTime
            End Try
        End Function

        ''' <summary>
        ''' Builds a multi-line dump for diagnostics; any exception is swallowed and the text
        ''' gathered so far is returned.
        ''' </summary>
        Public Function DebugGetString() As String
            Dim str As New StringBuilder()
            Try
                str.AppendLine(String.Format("SubscriptionId: {0}", Me.SubscriptionId.ToString()))
                str.AppendLine(String.Format("OwnerId: {0}", Me.OwnerId.ToString()))
                If String.IsNullOrEmpty(Me.OwnerDisplayName) = False Then
                    str.AppendLine(String.Format("OwnerDisplayName: {0}", Me.OwnerDisplayName))
                Else
                    str.AppendLine("OwnerDisplayName: empty")
                End If

                str.AppendLine(String.Format("RecordId: {0}", Me.RecordId.ToString()))
                str.AppendLine(String.Format("TableId: {0}({1})", Me.TableId.ToString(), CInt(Me.TableId)))

                str.AppendLine(String.Format("EmailModel: {0}({1})", Me.EmailModel.ToString(), CInt(Me.EmailModel)))
                str.AppendLine(String.Format("EmailDay: {0}({1})", Me.EmailDay.ToString(), CInt(Me.EmailDay)))
                If String.IsNullOrEmpty(Me.EmailTime) = False Then
                    str.AppendLine(String.Format("EmailTime: {0}", Me.EmailTime))
                Else
                    str.AppendLine("EmailTime: empty")
                End If
                If String.IsNullOrEmpty(Me.EmailTime) = False Then
                    str.AppendLine(String.Format("EmailTime: {0}", Me.EmailTime))
                Else
                    str.AppendLine("EmailTime: empty")
                End If
                If String.IsNullOrEmpty(Me.Name) = False Then
                    str.AppendLine(String.Format("Name: {0}", Me.Name))
                Else
                    str.AppendLine("Name: empty")
                End If

                ' Uses the no-load property so dumping never fills the list, but each listed entry
                ' still costs one User load through the provider.
                If Me.SubscriptionUsersWithoutLoad Is Nothing Then
                    str.AppendLine("_SubscriptionUsers Is Nothing")
                Else
                    str.AppendLine(String.Format("_SubscriptionUsers.Count: {0}", Me.SubscriptionUsersWithoutLoad.Count.ToString()))
                    Dim i As Integer = 0
                    For Each UserSubscription In Me.SubscriptionUsersWithoutLoad
                        str.AppendLine(String.Format("    .....SubscriptionUsers {0}", i.ToString()))
                        Dim user As Users.User = Nothing
                        If UserSubscription IsNot Nothing Then
                            user = Users.User.LoadById(Provider, UserSubscription.UserId, False, False)
                            str.Append(UserSubscription.DebugGetString("    ", user))
                        End If
                        i += 1
                    Next
                    str.AppendLine()
                End If

            Catch ex As Exception

            End Try
            Return str.ToString()
        End Function

		''' <summary>
		'''	 Constructor
		''' </summary>
		''' <remarks></remarks>
		Friend Sub New(provider As GartaNia.Fundamentals.Model.Provider)
			MyBase.New(provider)
		End Sub
	End Class
End Namespace
