' Represents one user's membership in a subscription: the user's id and name, the owning
' SubscriptionId and three timestamps, with loading and saving sent to provider.SubscriptionUser.
' Subscription gets lists of these through LoadBySubscriptionId and nests them in its XML through
' ToXml and FromXml. MaxActionDate is the only field with an optional attribute: it is written
' only when it holds a valid database date and read only when present, so otherwise its MIN_DATE
' default survives a round trip.
Imports System.Xml
Imports System.Text
Imports GartaNia.Fundamentals.Model.Providers
Namespace Model.Subscription
	Public Class SubscriptionUser
		Inherits GartaNiaObject

#Region "Data"
		Private _SubscriptionUserId As Integer
		Public Property SubscriptionUserId() As Integer
			Get
				Return Me._SubscriptionUserId
			End Get
			Set(value As Integer)
				_SubscriptionUserId = value
			End Set
		End Property

		Private _UserName As String
		Public Property UserName() As String
			Get
				Return Me._UserName
			End Get
			Set(value As String)
				_UserName = value
			End Set
		End Property

		Private _SubscriptionId As Integer
		Public Property SubscriptionId() As Integer
			Get
				Return Me._SubscriptionId
			End Get
			Set(value As Integer)
				_SubscriptionId = value
			End Set
		End Property

		Private _UserId As Integer
		Public Property UserId() As Integer
			Get
				Return Me._UserId
			End Get
			Set(value As Integer)
				_UserId = value
			End Set
		End Property

		''' <summary>
		''' Written to XML on every call, including when it still holds the default Date value.
		''' </summary>
		Private _EmailLastNotification As Date
		Public Property EmailLastNotification() As Date
			Get
				Return Me._EmailLastNotification
			End Get
			Set(value As Date)
				_EmailLastNotification = value
			End Set
		End Property

		Private _UILastViewed As Date
		Public Property UILastViewed() As Date
			Get
				Return Me._UILastViewed
			End Get
			Set(value As Date)
				_UILastViewed = value
			End Set
		End Property

        ''' <summary>
        ''' Starts at General.MIN_DATE; ToXml leaves it out unless IsCorrectDBDate accepts the
        ''' value.
        ''' </summary>
        Private _MaxActionDate As Date = GartaNia.Fundamentals.General.MIN_DATE
        Public Property MaxActionDate() As Date 
            Get
                Return Me._MaxActionDate
            End Get
            Set(value As Date)
                 _MaxActionDate = value
            End Set
        End Property

#End Region
#Region "Load, Save"
        ''' <summary>
        ''' Returns an unsaved instance with all ids 0 and every date at its default, with
        ''' MaxActionDate at MIN_DATE.
        ''' </summary>
        Public Shared Function Create(provider As GartaNia.Fundamentals.Model.Provider) As SubscriptionUser
            Return New SubscriptionUser(provider)
        End Function

#Region "Serialising to XML"

        ''' <summary>
        ''' Attribute names must match FromXml, including the lower-case "uILastViewed" spelling
        ''' used on both sides.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "subscriptionUserId", Me._SubscriptionUserId)
            SetAttribute(element, "subscriptionId", Me._SubscriptionId)
            SetAttribute(element, "userId", Me._UserId)
            SetAttribute(element, "emailLastNotification", Me._EmailLastNotification)
            SetAttribute(element, "uILastViewed", Me._UILastViewed)
            SetAttribute(element, "userName", Me._UserName)
            If GartaNia.Fundamentals.General.IsCorrectDBDate(MaxActionDate) Then
                SetAttribute(element, "maxActionDate", Me._MaxActionDate)
            End If

            Return element
		End Function

		''' <summary>
		''' Only maxActionDate is checked for presence; the other attributes are read directly with
		''' GetInteger, GetString and GetDate.
		''' </summary>
		Public Shared Function FromXml(provider As GartaNia.Fundamentals.Model.Provider, currentElement As XmlElement) As SubscriptionUser
            Dim result = New SubscriptionUser(provider)
            With result
                .SubscriptionUserId = GetInteger(currentElement, "subscriptionUserId")
                .UserName = GetString(currentElement, "userName")
                .SubscriptionId = GetInteger(currentElement, "subscriptionId")
                .UserId = GetInteger(currentElement, "userId")
                .EmailLastNotification = GetDate(currentElement, "emailLastNotification")
                .UILastViewed = GetDate(currentElement, "uILastViewed")
                If currentElement.Attributes("maxActionDate") IsNot Nothing Then
                    .MaxActionDate = GetDate(currentElement, "maxActionDate")
                End If
            End With
            Return result
        End Function

#End Region

		''' <summary>
		''' Overrides the base member with no action.
		''' </summary>
		Public Overrides Sub Reload()

		End Sub

        ''' <summary>
        ''' subscriptionId is not validated here; Subscription's lazy getter calls this only for
        ''' positive ids.
        ''' </summary>
        Public Shared Function LoadBySubscriptionId(provider As GartaNia.Fundamentals.Model.Provider, subscriptionId As Integer) As GartaNiaObjectList(Of SubscriptionUser)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.SubscriptionUser.LoadBySubscriptionId(subscriptionId)
        End Function

        ''' <summary>
        ''' With overrideId False, the returned id is reported but not copied, so an instance can be
        ''' saved while keeping its SubscriptionUserId. A result of -1 never overwrites the id.
        ''' </summary>
        Public Function Save(Optional overrideId As Boolean = True) As Integer
            Dim id As Integer = Me.Provider.SubscriptionUser.Save(Me)
            If id <> -1 Then
                If overrideId Then
                    Me.SubscriptionUserId = id
                End If
            End If
            Return id
        End Function

        ''' <summary>
        ''' Obsolete with the error flag False, so callers get a compiler warning rather than an
        ''' error.
        ''' </summary>
        <Obsolete("This method is obsolete", False)>
		Public Shared Function NeedSendLog(provider As GartaNia.Fundamentals.Model.Provider, subscriptionUserId As Integer) As Boolean
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.SubscriptionUser.NeedSendLog(subscriptionUserId)
		End Function
#End Region

		''' <summary>
		''' Friend constructor: code outside the assembly obtains instances through Create, FromXml
		''' or LoadBySubscriptionId.
		''' </summary>
		Friend Sub New(provider As GartaNia.Fundamentals.Model.Provider)
			MyBase.New(provider)
		End Sub
        ''' <summary>
        ''' Starts each line with prefix, which Subscription.DebugGetString sets to four spaces for
        ''' indentation. user may be Nothing, and a missing or empty primary address prints as "is
        ''' null". Exceptions are swallowed and the partial text is returned.
        ''' </summary>
        Public Function DebugGetString(prefix As String, user As Users.User) As String
            Dim str As New StringBuilder()
            Try
                str.AppendLine(prefix + String.Format("SubscriptionUserId: {0}", Me.SubscriptionUserId.ToString()))
                If String.IsNullOrEmpty(Me.UserName) = False Then
                    str.AppendLine(prefix + String.Format("UserName: {0}", Me.UserName))
                Else
                    str.AppendLine(prefix + "UserName: is null")
                End If
                str.AppendLine(prefix + String.Format("SubscriptionId: {0}", Me.SubscriptionId.ToString()))
                str.AppendLine(prefix + String.Format("UserId: {0}", Me.UserId.ToString()))
                str.AppendLine(prefix + String.Format("EmailLastNotification: {0}", Me.EmailLastNotification.ToString()))
                str.AppendLine(prefix + String.Format("UILastViewed: {0}", Me.UILastViewed.ToString()))

                If user Is Nothing Then
                    str.AppendLine(prefix + "User: is null")
                Else
                    If user.PrimaryEmailAddress Is Nothing OrElse String.IsNullOrEmpty(user.PrimaryEmailAddress.Address) Then
                        str.AppendLine(prefix + "user.PrimaryEmailAddress: is null")
                    Else
                        str.AppendLine(prefix + String.Format("user.PrimaryEmailAddress.Address: {0}", user.PrimaryEmailAddress.Address))

                    End If

                End If
            Catch ex As Exception

            End Try
            Return str.ToString()
        End Function
    End Class

End Namespace
