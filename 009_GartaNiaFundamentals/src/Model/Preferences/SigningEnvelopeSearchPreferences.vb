' Holds search settings for this preference type: a user id, a user id list, an envelope status,
' and two date ranges (started and deadline), each backed by a CustomTimePeriod. All of these are
' persisted through the inherited Xml string. PackXml writes the ids, the status and both periods
' as attributes of an element named after the class, inside an "object" wrapper. UnPackXml reads
' them back, and when a period attribute is missing it rebuilds that period from separate from, to
' and constant attributes. The period getters create a period on first read, so packing,
' comparing, cloning or printing can attach new period objects to the instance.
Imports System.Xml

Imports GartaNia.Fundamentals.Model.SearchFilter

Namespace Model.Preferences
    Public Class SigningEnvelopeSearchPreferences
        Inherits UserPreferences

        ''' <summary>
        ''' Nothing assigned to an Integer gives 0, so an unset user id and status read as 0.
        ''' </summary>
        Private _SearchUserId As Integer = Nothing
        Private _SearchUserIdList As String
        Private _EnvelopeStatusId As Integer = Nothing
        ''' <summary>
        ''' The date bounds default to General.MIN_DATE and General.MAX_DATE, and Clear restores
        ''' these same values.
        ''' </summary>
        Private _StartedDateFrom As Date = GartaNia.Fundamentals.General.MIN_DATE
        Private _StartedDateTo As Date = GartaNia.Fundamentals.General.MAX_DATE
        ''' <summary>
        ''' Stays Nothing until the matching property getter runs, which creates one from the
        ''' provider.
        ''' </summary>
        Private _StartedCustomTimePeriod As CustomTimePeriod

        Private _DeadlineDateFrom As Date = GartaNia.Fundamentals.General.MIN_DATE
        Private _DeadlineDateTo As Date = GartaNia.Fundamentals.General.MAX_DATE
        Private _DeadlineCustomTimePeriod As CustomTimePeriod

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            ' Fixing the type here matches the SigningEnvelopeSearchPreferences case in
            ' UserPreferences.Create and the type that LoadByUserId asks the store for.
            Type = UserPreferencesEnum.SigningEnvelopeSearchPreferences
        End Sub

        ''' <summary>
        ''' Resets the ids, the status and the four date bounds: the user id and status become 0 and
        ''' the list becomes an empty string rather than Nothing. The two CustomTimePeriod objects
        ''' are left as they are.
        ''' </summary>
        Public Overloads Sub Clear()
            SearchUserId = Nothing
            SearchUserIdList = String.Empty
            EnvelopeStatusId = Nothing
            StartedDateFrom = GartaNia.Fundamentals.General.MIN_DATE
            StartedDateTo = GartaNia.Fundamentals.General.MAX_DATE
            DeadlineDateFrom = GartaNia.Fundamentals.General.MIN_DATE
            DeadlineDateTo = GartaNia.Fundamentals.General.MAX_DATE
        End Sub

        Public Property SearchUserId As Integer
            Get
                Return _SearchUserId
            End Get
            Set(ByVal value As Integer)
                _SearchUserId = value
            End Set
        End Property

        Public Property SearchUserIdList As String
            Get
                Return _SearchUserIdList
            End Get
            Set(ByVal value As String)
                _SearchUserIdList = value
            End Set
        End Property

        Public Property EnvelopeStatusId As Integer
            Get
                Return _EnvelopeStatusId
            End Get
            Set(ByVal value As Integer)
                _EnvelopeStatusId = value
            End Set
        End Property

        Public Property StartedDateFrom As Date
            Get
                Return _StartedDateFrom
            End Get
            Set(ByVal value As Date)
                _StartedDateFrom = value
            End Set
        End Property

        Public Property StartedDateTo As Date
            Get
                Return _StartedDateTo
            End Get
            Set(ByVal value As Date)
                _StartedDateTo = value
            End Set
        End Property

        ''' <summary>
        ''' Creates a period from the provider on first read, so this getter returns Nothing only if
        ''' Create does. Assigning Nothing just makes the next read create a fresh period.
        ''' </summary>
        Public Property StartedCustomTimePeriod As CustomTimePeriod
            Get
                If _StartedCustomTimePeriod Is Nothing Then
                    _StartedCustomTimePeriod = CustomTimePeriod.Create(Provider)
                End If
                Return _StartedCustomTimePeriod
            End Get
            Set(ByVal value As CustomTimePeriod)
                _StartedCustomTimePeriod = value
            End Set
        End Property

        Public Property DeadlineDateFrom As Date
            Get
                Return _DeadlineDateFrom
            End Get
            Set(ByVal value As Date)
                _DeadlineDateFrom = value
            End Set
        End Property

        Public Property DeadlineDateTo As Date
            Get
                Return _DeadlineDateTo
            End Get
            Set(ByVal value As Date)
                _DeadlineDateTo = value
            End Set
        End Property

        Public Property DeadlineCustomTimePeriod As CustomTimePeriod
            Get
                If _DeadlineCustomTimePeriod Is Nothing Then
                    _DeadlineCustomTimePeriod = CustomTimePeriod.Create(Provider)
                End If
                Return _DeadlineCustomTimePeriod
            End Get
            Set(ByVal value As CustomTimePeriod)
                _DeadlineCustomTimePeriod = value
            End Set
        End Property

        ''' <summary>
        ''' Builds an "object" element holding one element named after the runtime type, and stores
        ''' its OuterXml in Xml. The started and deadline date bounds are not written on their own;
        ''' they appear only inside the two period strings. Reading the periods here creates them if
        ''' they are absent.
        ''' </summary>
        Public Overrides Sub PackXml()
            Dim xmlDoc As XmlDocument = New XmlDocument
            Dim mainElement As XmlElement = xmlDoc.CreateElement("object")

            Dim currentElement As XmlElement = mainElement.OwnerDocument.CreateElement(Me.GetType().Name)
            mainElement.AppendChild(currentElement)
            xmlDoc.AppendChild(mainElement)

            SetAttribute(currentElement, "id", Id)
            SetAttribute(currentElement, "searchUserId", SearchUserId)
            SetAttribute(currentElement, "searchUserIdList", SearchUserIdList)
            SetAttribute(currentElement, "envelopeStatusId", EnvelopeStatusId)
            SetAttribute(currentElement, "startedCustomTimePeriod", StartedCustomTimePeriod.ToXmlString())
            SetAttribute(currentElement, "deadlineCustomTimePeriod", DeadlineCustomTimePeriod.ToXmlString())

            Xml = xmlDoc.OuterXml
        End Sub

        ''' <summary>
        ''' Reverses PackXml. Xml must hold well-formed XML, because LoadXml throws on empty or
        ''' malformed text, and the base FromXml logs and rethrows such a failure.
        ''' </summary>
        Public Overrides Sub UnPackXml()
            Dim currentElement As XmlElement
            Dim xmlDoc As New XmlDocument()
            xmlDoc.LoadXml(Xml)

            Dim mainElement As XmlElement = TryCast(xmlDoc.SelectSingleNode("object"), XmlElement)

            ' Accepts both the wrapped form written by PackXml and a bare element as the document
            ' root. If the wrapper's first child is not an element (for example whitespace),
            ' TryCast yields Nothing and no values are read.
            If mainElement IsNot Nothing AndAlso mainElement.HasChildNodes AndAlso mainElement.ChildNodes.Count > 0 Then
                currentElement = TryCast(mainElement.ChildNodes(0), XmlElement)
            Else
                currentElement = TryCast(xmlDoc.SelectSingleNode("/*"), XmlElement)
            End If

            If currentElement IsNot Nothing Then
                ' searchUserId is read unconditionally, whereas the list replaces the current
                ' value only when its attribute exists.
                SearchUserId = GetInteger(currentElement, "searchUserId")
                If currentElement.Attributes("searchUserIdList") IsNot Nothing Then
                    SearchUserIdList = GetString(currentElement, "searchUserIdList")
                End If

                If currentElement.Attributes("envelopeStatusId") IsNot Nothing Then
                    EnvelopeStatusId = GetInteger(currentElement, "envelopeStatusId")
                Else
                    ' A missing status attribute sets -2 instead of keeping the current value or
                    ' 0.
                    EnvelopeStatusId = -2
                End If

                ' A period attribute takes precedence. Otherwise the separate form needs all three
                ' of the from, to and constant attributes; if any one is missing, the period and
                ' the date bounds are left untouched.
                If currentElement.Attributes("startedCustomTimePeriod") IsNot Nothing Then

                    StartedCustomTimePeriod = CustomTimePeriod.FromXmlString(Provider, GetString(currentElement, "startedCustomTimePeriod"))

                ElseIf currentElement.Attributes("startedDateFrom") IsNot Nothing AndAlso
                       currentElement.Attributes("startedDateTo") IsNot Nothing AndAlso
                       currentElement.Attributes("startedDateConstants") IsNot Nothing Then

                    StartedDateFrom = GetDate(currentElement, "startedDateFrom")
                    StartedDateTo = GetDate(currentElement, "startedDateTo")

                    ' The constant falls back to -1 when DateConstants does not define it; for
                    ' example, a stored 999 that the enum lacks becomes CType(-1, DateConstants).
                    Dim iStartedConstant As Integer = -1
                    If currentElement.HasAttribute("startedDateConstants") Then iStartedConstant = GetInteger(currentElement, "startedDateConstants")

                    Dim startedConstant As DateConstants
                    If [Enum].IsDefined(GetType(DateConstants), iStartedConstant) Then
                        startedConstant = CType(iStartedConstant, DateConstants)
                    Else
                        startedConstant = CType(-1, DateConstants)
                    End If

                    ' The stored range is copied onto the period, which the getter creates if
                    ' needed, before the constant is applied to it.
                    StartedCustomTimePeriod.FixedDateFrom = StartedDateFrom
                    StartedCustomTimePeriod.FixedDateTo = StartedDateTo

                    ' If the constant is rejected with an exception, -1 is applied instead, and an
                    ' exception from that second call propagates.
                    Try
                        StartedCustomTimePeriod.SetTimePeriodConstant(startedConstant)
                    Catch ex As Exception
                        StartedCustomTimePeriod.SetTimePeriodConstant(CType(-1, DateConstants))
                    End Try

                End If

                ' Uses the same precedence and fallback as the started period, applied to the
                ' deadline attributes.
                If currentElement.Attributes("deadlineCustomTimePeriod") IsNot Nothing Then
                    DeadlineCustomTimePeriod = CustomTimePeriod.FromXmlString(Provider, GetString(currentElement, "deadlineCustomTimePeriod"))
                ElseIf currentElement.Attributes("deadlineDateFrom") IsNot Nothing AndAlso
                       currentElement.Attributes("deadlineDateTo") IsNot Nothing AndAlso
                       currentElement.Attributes("deadlineDateConstants") IsNot Nothing Then

                    DeadlineDateFrom = GetDate(currentElement, "deadlineDateFrom")
                    DeadlineDateTo = GetDate(currentElement, "deadlineDateTo")

                    Dim iDeadlineConstant As Integer = -1
                    If currentElement.HasAttribute("deadlineDateConstants") Then iDeadlineConstant = GetInteger(currentElement, "deadlineDateConstants")

                    Dim deadlineConstant As DateConstants
                    If [Enum].IsDefined(GetType(DateConstants), iDeadlineConstant) Then
                        deadlineConstant = CType(iDeadlineConstant, DateConstants)
                    Else
                        deadlineConstant = CType(-1, DateConstants)
                    End If

                    DeadlineCustomTimePeriod.FixedDateFrom = DeadlineDateFrom
                    DeadlineCustomTimePeriod.FixedDateTo = DeadlineDateTo

                    Try
                        DeadlineCustomTimePeriod.SetTimePeriodConstant(deadlineConstant)
                    Catch ex As Exception
                        DeadlineCustomTimePeriod.SetTimePeriodConstant(CType(-1, DateConstants))
                    End Try
                End If

            End If

        End Sub

        ''' <summary>
        ''' Rejects a null provider before construction; outside the assembly this is the way to
        ''' build one, because the constructor is Friend.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As SigningEnvelopeSearchPreferences
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return New SigningEnvelopeSearchPreferences(provider)
        End Function

        ''' <summary>
        ''' Asks the provider's preference store for this user's entries of this type and returns
        ''' the first, or Nothing when the result is Nothing or empty. The CType throws
        ''' InvalidCastException if that first entry is not this class.
        ''' </summary>
        Public Shared Function LoadByUserId(ByVal provider As Provider, ByVal userId As Integer) As SigningEnvelopeSearchPreferences
            Dim prefs As SigningEnvelopeSearchPreferences
            Dim userPreferences As GartaNiaObjectList(Of UserPreferences)

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            userPreferences = provider.UserPreferences.LoadByUserIdNew(userId, UserPreferencesEnum.SigningEnvelopeSearchPreferences)

            If userPreferences IsNot Nothing AndAlso userPreferences.Count > 0 Then
                prefs = CType(userPreferences(0), SigningEnvelopeSearchPreferences)
            Else
                prefs = Nothing
            End If

            Return prefs
        End Function

        ''' <summary>
        ''' Compares the id list, the status, both pairs of date bounds and both periods in that
        ''' order, returning at the first difference. Periods are compared with
        ''' EqualsByDateParameters. SearchUserId and Id are not compared.
        ''' </summary>
        Public Overrides Function Equals(ByVal o As Object) As Boolean
            Dim tp As SigningEnvelopeSearchPreferences

            ' Nothing or an unrelated type is unequal; an instance of a subclass passes the TypeOf
            ' test.
            If o Is Nothing OrElse Not TypeOf o Is SigningEnvelopeSearchPreferences Then
                Return False
            Else
                tp = CType(o, SigningEnvelopeSearchPreferences)

                ' In Visual Basic, <> on strings treats Nothing and an empty string as equal, so
                ' an unset list matches a cleared one.
                If SearchUserIdList <> tp.SearchUserIdList Then
                    Return False
                ElseIf EnvelopeStatusId <> tp.EnvelopeStatusId Then
                    Return False
                ElseIf StartedDateFrom <> tp.StartedDateFrom Then
                    Return False
                ElseIf StartedDateTo <> tp.StartedDateTo Then
                    Return False
                ElseIf StartedCustomTimePeriod IsNot Nothing AndAlso tp.StartedCustomTimePeriod Is Nothing OrElse
                   StartedCustomTimePeriod Is Nothing AndAlso tp.StartedCustomTimePeriod IsNot Nothing Then

                    Return False
                ElseIf StartedCustomTimePeriod Is Nothing AndAlso tp.StartedCustomTimePeriod Is Nothing Then
                    'ignore
                ElseIf StartedCustomTimePeriod IsNot Nothing AndAlso
                    tp.StartedCustomTimePeriod IsNot Nothing AndAlso
                    Not StartedCustomTimePeriod.EqualsByDateParameters(tp.StartedCustomTimePeriod) Then
                    Return False
                ElseIf DeadlineDateFrom <> tp.DeadlineDateFrom Then
                    Return False
                ElseIf DeadlineDateTo <> tp.DeadlineDateTo Then
                    Return False
                ElseIf DeadlineCustomTimePeriod IsNot Nothing AndAlso tp.DeadlineCustomTimePeriod Is Nothing OrElse
                   DeadlineCustomTimePeriod Is Nothing AndAlso tp.DeadlineCustomTimePeriod IsNot Nothing Then

                    Return False
                ElseIf DeadlineCustomTimePeriod Is Nothing AndAlso tp.DeadlineCustomTimePeriod Is Nothing Then
                    'ignore
                ElseIf DeadlineCustomTimePeriod IsNot Nothing AndAlso
                    tp.DeadlineCustomTimePeriod IsNot Nothing AndAlso
                    Not DeadlineCustomTimePeriod.EqualsByDateParameters(tp.DeadlineCustomTimePeriod) Then
                    Return False
                End If

            End If
            Return True
        End Function

        ''' <summary>
        ''' Shadows the base Clone to return this type. The base copy is taken first, then each
        ''' period is replaced with that period's own Clone, so the copy does not keep this
        ''' instance's period objects. The IsNot Nothing checks read the getters, which creates any
        ''' missing period here first.
        ''' </summary>
        Public Shadows Function Clone() As SigningEnvelopeSearchPreferences
            Dim tp As SigningEnvelopeSearchPreferences = CType(MyBase.Clone(), SigningEnvelopeSearchPreferences)
            If StartedCustomTimePeriod IsNot Nothing Then tp.StartedCustomTimePeriod = StartedCustomTimePeriod.Clone()
            If DeadlineCustomTimePeriod IsNot Nothing Then tp.DeadlineCustomTimePeriod = DeadlineCustomTimePeriod.Clone()
            Return tp
        End Function

        ''' <summary>
        ''' Renders the settings as indented lines for debugging. Each level adds four spaces (level
        ''' 2 gives 8), and nested periods are rendered by CustomTimePeriod.DebugGetString at level
        ''' + 1. Any exception is swallowed, and the text built up to that point is returned.
        ''' </summary>
        Public Shared Function DebugGetString(ByVal preferences As SigningEnvelopeSearchPreferences, ByVal level As Integer) As String
            Dim msg As New System.Text.StringBuilder
            Try
                Dim ind As String = New String(CChar(" "), level * 4)

                If preferences IsNot Nothing Then
                    msg.AppendLine(ind & String.Format("SearchUserId: {0}", preferences.SearchUserId.ToString))

                    If Not String.IsNullOrEmpty(preferences.SearchUserIdList) Then
                        msg.AppendLine(ind & String.Format("SearchUserIdList: {0}", preferences.SearchUserIdList))
                    Else
                        msg.AppendLine(ind & "SearchUserIdList: Empty")
                    End If

                    msg.AppendLine(ind & String.Format("EnvelopeStatusId: {0}", preferences.EnvelopeStatusId.ToString))

                    msg.AppendLine(ind & String.Format("StartedDateFrom: {0}", preferences.StartedDateFrom.ToLongDateString))
                    msg.AppendLine(ind & String.Format("StartedDateTo: {0}", preferences.StartedDateTo.ToLongDateString))
                    ' Reading the property here creates a period if none exists, so printing can
                    ' change the instance.
                    If preferences.StartedCustomTimePeriod IsNot Nothing Then
                        msg.AppendLine(CustomTimePeriod.DebugGetString(preferences.StartedCustomTimePeriod, level + 1))
                    Else
                        msg.AppendLine(ind & "StartedCustomTimePeriod is null")
                    End If

                    msg.AppendLine(ind & String.Format("DeadlineDateFrom: {0}", preferences.DeadlineDateFrom.ToLongDateString))
                    msg.AppendLine(ind & String.Format("DeadlineDateTo: {0}", preferences.DeadlineDateTo.ToLongDateString))
                    If preferences.DeadlineCustomTimePeriod IsNot Nothing Then
                        msg.AppendLine(CustomTimePeriod.DebugGetString(preferences.DeadlineCustomTimePeriod, level + 1))
                    Else
                        msg.AppendLine(ind & "DeadlineCustomTimePeriod is null")
                    End If
                Else
                    msg.AppendLine(ind & "preferences is null")
                End If

            Catch ex As Exception
            End Try

            Return msg.ToString
        End Function

    End Class
End Namespace
