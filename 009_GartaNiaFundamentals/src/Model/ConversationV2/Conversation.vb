' Holds one conversation entry attached to a parent record, identified by TableId plus RecordId,
' and moves it between memory, XML and the data layer. Authorship and timestamps are kept in pairs
' (created and last edited); the derived LastTouched properties prefer the edit values and fall
' back to the creation values. ToXml writes only the fields that differ from their initial
' defaults, under short attribute names, and FromXml sets only the attributes it finds, so omitted
' fields come back at those defaults. Save and the shared load and save methods pass straight
' through to Provider.ConversationV2, and Save copies a returned id back into ConversationId.
Namespace Model.ConversationV2
Public Class Conversation
    Inherits GartaNiaObject

#Region "Constructor And Create Method"

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Unlike the parameterless constructor, this rejects a missing provider up front, because Save
    ''' and the shared methods reach the data layer through it.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As Conversation
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New Conversation(provider)
    End Function

    ''' <summary>
    ''' Shadows the base Clone only to return the concrete type; the DirectCast throws
    ''' InvalidCastException if the base copy is not a Conversation at run time.
    ''' </summary>
    Public Shadows Function Clone() As Conversation
        Return DirectCast(MyBase.Clone(), Conversation)
    End Function

#End Region 'Constructor And Create Method

#Region "Properties"

    ''' <summary>
    ''' Only New carries behaviour: assigning it through CreationState generates a fresh
    ''' NewlyItemGuidIdentifier. NotTouched is the initial value, and ToXml omits it.
    ''' </summary>
    Public Enum CreationStateEnum
        NotTouched
        [New]
        Edited
        Deleted
    End Enum

    ''' <summary>
    ''' 0 means the entry has never been saved (see IsNewObject); Save overwrites it with the id the
    ''' data layer returns.
    ''' </summary>
    Private _ConversationId As Integer = 0
    Public Property ConversationId() As Integer
        Get
            Return _ConversationId
        End Get
        Set(ByVal Value As Integer)
            _ConversationId = Value
        End Set
    End Property


    ''' <summary>
    ''' _NoValue is the "unset" marker that ToXml checks for; together with RecordId this names the
    ''' parent record that the shared load and save methods filter on.
    ''' </summary>
    Private _TableId As Enums.TableId = Enums.TableId._NoValue
    Public Property TableId() As Enums.TableId
        Get
            Return _TableId
        End Get
        Set(ByVal value As Enums.TableId)
            _TableId = value
        End Set
    End Property

    Private _RecordId As Integer = 0
    Public Property RecordId() As Integer
        Get
            Return _RecordId
        End Get
        Set(ByVal value As Integer)
            _RecordId = value
        End Set
    End Property

    Private _CreatedBy As Integer = 0
    Public Property CreatedBy() As Integer
        Get
            Return _CreatedBy
        End Get
        Set(ByVal value As Integer)
            _CreatedBy = value
        End Set
    End Property

    Private _CreatedBy_Name As String = String.Empty
    Public Property CreatedBy_Name() As String
        Get
            Return _CreatedBy_Name
        End Get
        Set(value As String)
            _CreatedBy_Name = value
        End Set
    End Property

    Private _CreatedBy_DisplayName As String = String.Empty
    Public Property CreatedBy_DisplayName() As String
        Get
            Return _CreatedBy_DisplayName
        End Get
        Set(value As String)
            _CreatedBy_DisplayName = value
        End Set
    End Property

    ''' <summary>
    ''' Date.MinValue marks "not set": ToXml skips it, and LastTouched relies on the same marker for
    ''' LastEdited.
    ''' </summary>
    Private _Created As Date = Date.MinValue
    Public Property Created() As Date
        Get
            Return _Created
        End Get
        Set(ByVal Value As Date)
            _Created = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter converts to UTC before storing, so Created holds universal time. The getter
    ''' converts back, and DateTime.ToLocalTime treats an Unspecified kind as UTC.
    ''' </summary>
    Public Property Created_LocalTime() As Date
        Get
            Return Created.ToLocalTime
        End Get
        Set(value As Date)
            Created = value.ToUniversalTime
        End Set
    End Property

    Private _LastEditedBy As Integer = 0
    Public Property LastEditedBy() As Integer
        Get
            Return _LastEditedBy
        End Get
        Set(ByVal value As Integer)
            _LastEditedBy = value
        End Set
    End Property

    Private _LastEditedBy_Name As String = String.Empty
    Public Property LastEditedBy_Name() As String
        Get
            Return _LastEditedBy_Name
        End Get
        Set(value As String)
            _LastEditedBy_Name = value
        End Set
    End Property

    Private _LastEditedBy_DisplayName As String = String.Empty
    Public Property LastEditedBy_DisplayName() As String
        Get
            Return _LastEditedBy_DisplayName
        End Get
        Set(value As String)
            _LastEditedBy_DisplayName = value
        End Set
    End Property

    Private _LastEdited As Date = Date.MinValue
    Public Property LastEdited() As Date
        Get
            Return _LastEdited
        End Get
        Set(ByVal Value As Date)
            _LastEdited = Value
        End Set
    End Property

    Public Property LastEdited_LocalTime() As Date
        Get
            Return LastEdited.ToLocalTime
        End Get
        Set(value As Date)
            LastEdited = value.ToUniversalTime
        End Set
    End Property

    Private _Body As String = String.Empty
    Public Property Body() As String
        Get
            Return _Body
        End Get
        Set(ByVal value As String)
            _Body = value
        End Set
    End Property

    ''' <summary>
    ''' Neither this nor NewlyItemGuidIdentifier is written by ToXml, so both are empty after a
    ''' FromXml round trip unless CreationState regenerates the identifier.
    ''' </summary>
    Private _InitialBody As String = String.Empty
    Public Property InitialBody() As String
        Get
            Return _InitialBody
        End Get
        Set(value As String)
            _InitialBody = value
        End Set
    End Property

    ''' <summary>
    ''' A plain field rather than a property; it is serialized as "muids" and passed around as an
    ''' opaque string, never parsed here.
    ''' </summary>
    Public MentionedUsersIDsString As String = String.Empty

    ''' <summary>
    ''' The setter has a side effect, so order matters: assigning New after setting
    ''' NewlyItemGuidIdentifier replaces that identifier. FromXml assigns this, so reading cS = 1
    ''' (New) creates a new identifier rather than restoring an earlier one.
    ''' </summary>
    Private _CreationState As CreationStateEnum = CreationStateEnum.NotTouched
    Public Property CreationState() As CreationStateEnum
        Get
            Return _CreationState
        End Get
        Set(value As CreationStateEnum)
            _CreationState = value
            Select Case value
                Case CreationStateEnum.New
                    ' Guid.ToString() yields 36 characters with four hyphens; removing them leaves
                    ' a 32-character hexadecimal key.
                    _NewlyItemGuidIdentifier = Guid.NewGuid.ToString().Replace("-", "")
                Case Else
            End Select
        End Set
    End Property

    Private _NewlyItemGuidIdentifier As String = String.Empty
    Public Property NewlyItemGuidIdentifier() As String
        Get
            Return _NewlyItemGuidIdentifier
        End Get
        Set(value As String)
            _NewlyItemGuidIdentifier = value
        End Set
    End Property

    ''' <summary>
    ''' Based solely on the id, so an entry loaded from XML without "cI" counts as new even if it
    ''' has other data.
    ''' </summary>
    Public Overrides ReadOnly Property IsNewObject() As Boolean
        Get
            Return (ConversationId = 0)
        End Get
    End Property


    ''' <summary>
    ''' This is the person who created or last edited this Conversation
    ''' </summary>
    Public ReadOnly Property LastTouchedBy() As Integer
        Get
            ' Any non-positive LastEditedBy, including the default 0, counts as never edited. For
            ' example, CreatedBy 7 and LastEditedBy 0 returns 7, while LastEditedBy 12 returns 12.
            If LastEditedBy <= 0 Then
                Return CreatedBy
            Else
                Return LastEditedBy
            End If
        End Get
    End Property

    Public ReadOnly Property LastTouchedBy_DisplayName As String
        Get
            ' Chooses by the id, then falls back to the creator's name when the chosen one is
            ' empty. For example, LastEditedBy 12 with an empty LastEditedBy_DisplayName still
            ' returns CreatedBy_DisplayName.
            Dim lastTouchedBy_DisplayName_Alt As String = String.Empty
            Try
                lastTouchedBy_DisplayName_Alt = If(LastEditedBy > 0, LastEditedBy_DisplayName, CreatedBy_DisplayName)
            Catch ex As Exception
            End Try
            If String.IsNullOrEmpty(lastTouchedBy_DisplayName_Alt) Then
                lastTouchedBy_DisplayName_Alt = CreatedBy_DisplayName
            End If
            Return lastTouchedBy_DisplayName_Alt
        End Get
    End Property


    ''' <summary>
    ''' This is the date when the Conversation was created, or last edited
    ''' </summary>
    Public ReadOnly Property LastTouched() As DateTime
        Get
            ' Uses the MinValue marker rather than LastEditedBy, so an edit date without an editor
            ' id still counts as the last touch.
            If LastEdited = DateTime.MinValue Then
                Return Created
            Else
                Return LastEdited
            End If
        End Get
    End Property

    Public ReadOnly Property LastTouched_LocalTime() As DateTime
        Get
            Return LastTouched.ToLocalTime
        End Get
    End Property


    ''' <summary>
    ''' Starts at the enum's zero value whatever name it carries; ToXml compares against 0 to decide
    ''' whether to write "dS".
    ''' </summary>
    Private _DiscardingState As Enums.DiscardingState = CType(0, Enums.DiscardingState)
    Public Property DiscardingState() As Enums.DiscardingState
        Get
            Return _DiscardingState
        End Get
        Set(value As Enums.DiscardingState)
            _DiscardingState = value
        End Set
    End Property


    Private _DiscardedDate As Date = Date.MinValue
    Public Property DiscardedDate() As Date
        Get
            Return _DiscardedDate
        End Get
        Set(value As Date)
            _DiscardedDate = value
        End Set
    End Property


#End Region 'Properties


#Region "Xml"

    ''' <summary>
    ''' Integer fields are written only when positive, so a RecordId of -5 is dropped and reads back
    ''' as 0. Strings are written only when non-empty, and dates only when not MinValue. Enums are
    ''' stored as their integer values.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim myRoot As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        If ConversationId > 0 Then
            SetAttribute(myRoot, "cI", ConversationId)
        End If
        If TableId <> GartaNia.Fundamentals.Enums.TableId._NoValue Then
            SetAttribute(myRoot, "tI", CType(TableId, Integer))
        End If
        If RecordId > 0 Then
            SetAttribute(myRoot, "rI", RecordId)
        End If
        If CreatedBy > 0 Then
            SetAttribute(myRoot, "cB", CreatedBy)
        End If
        If Not String.IsNullOrEmpty(CreatedBy_Name) Then
            SetAttribute(myRoot, "cBN", CreatedBy_Name)
        End If
        If Not String.IsNullOrEmpty(CreatedBy_DisplayName) Then
            SetAttribute(myRoot, "cBDN", CreatedBy_DisplayName)
        End If
        If Created <> Date.MinValue Then
            SetAttribute(myRoot, "c", Created)
        End If
        If LastEditedBy > 0 Then
            SetAttribute(myRoot, "lB", LastEditedBy)
        End If
        If Not String.IsNullOrEmpty(LastEditedBy_Name) Then
            SetAttribute(myRoot, "lBN", LastEditedBy_Name)
        End If
        If Not String.IsNullOrEmpty(LastEditedBy_DisplayName) Then
            SetAttribute(myRoot, "lBDN", LastEditedBy_DisplayName)
        End If
        If LastEdited <> Date.MinValue Then
            SetAttribute(myRoot, "l", LastEdited)
        End If
        If Not String.IsNullOrEmpty(Body) Then
            SetAttribute(myRoot, "b", Body)
        End If
        If Not String.IsNullOrEmpty(MentionedUsersIDsString) Then
            SetAttribute(myRoot, "muids", MentionedUsersIDsString)
        End If

        If CreationState <> CreationStateEnum.NotTouched Then
            SetAttribute(myRoot, "cS", CType(CreationState, Int32))
        End If
        If DiscardingState <> 0 Then
            SetAttribute(myRoot, "dS", CType(DiscardingState, Int32))
        End If
        If DiscardedDate <> Date.MinValue Then
            SetAttribute(myRoot, "dD", DiscardedDate)
        End If

        Return myRoot
    End Function

    ''' <summary>
    ''' Rejects any element whose tag is not the class name, matching the element the base ToXml
    ''' creates. Attributes are read independently, so their order in the XML does not matter.
    ''' </summary>
    Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Conversation

        If currentElement.Name <> GetType(Conversation).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Conversation).Name, currentElement.Name))
        Dim runningConversation As Conversation = New Conversation(provider)
        With runningConversation

            If currentElement.HasAttribute("cI") Then
                .ConversationId = SerializableObject.GetInteger(currentElement, "cI")
            End If
            If currentElement.HasAttribute("tI") Then
                .TableId = CType(SerializableObject.GetInteger(currentElement, "tI"), Enums.TableId)
            End If
            If currentElement.HasAttribute("rI") Then
                .RecordId = SerializableObject.GetInteger(currentElement, "rI")
            End If
            If currentElement.HasAttribute("cB") Then
                .CreatedBy = SerializableObject.GetInteger(currentElement, "cB")
            End If
            If currentElement.HasAttribute("cBN") Then
                .CreatedBy_Name = SerializableObject.GetString(currentElement, "cBN")
            End If
            If currentElement.HasAttribute("cBDN") Then
                .CreatedBy_DisplayName = SerializableObject.GetString(currentElement, "cBDN")
            End If
            If currentElement.HasAttribute("c") Then
                .Created = SerializableObject.GetDate(currentElement, "c")
            End If
            If currentElement.HasAttribute("lB") Then
                .LastEditedBy = SerializableObject.GetInteger(currentElement, "lB")
            End If
            If currentElement.HasAttribute("lBN") Then
                .LastEditedBy_Name = SerializableObject.GetString(currentElement, "lBN")
            End If
            If currentElement.HasAttribute("lBDN") Then
                .LastEditedBy_DisplayName = SerializableObject.GetString(currentElement, "lBDN")
            End If
            If currentElement.HasAttribute("l") Then
                .LastEdited = SerializableObject.GetDate(currentElement, "l")
            End If
            If currentElement.HasAttribute("b") Then
                .Body = SerializableObject.GetString(currentElement, "b")
            End If
            If currentElement.HasAttribute("cS") Then
                ' Goes through the CreationState setter, so a stored New value also produces a new
                ' NewlyItemGuidIdentifier.
                .CreationState = CType(SerializableObject.GetInteger(currentElement, "cS"), CreationStateEnum)
            End If
            If currentElement.HasAttribute("muids") Then
                .MentionedUsersIDsString = SerializableObject.GetString(currentElement, "muids")
            End If
            If currentElement.HasAttribute("dS") Then
                .DiscardingState = CType(SerializableObject.GetInteger(currentElement, "dS"), Enums.DiscardingState)
            End If
            If currentElement.HasAttribute("dD") Then
                .DiscardedDate = SerializableObject.GetDate(currentElement, "dD")
            End If

        End With
        Return runningConversation
    End Function

#End Region 'Xml

#Region "PerformActions"

    ''' <summary>
    ''' A result of -1 leaves ConversationId unchanged, so an unsaved entry stays new. Any other
    ''' result becomes the id; for example, 57 makes IsNewObject false. The raw result is returned
    ''' either way.
    ''' </summary>
    Public Function Save(parentObjectLogEntryId As Int32, parentObjectLogEntryDataId As Int32) As Integer
        Dim retVal As Integer = Provider.ConversationV2.Save(Me, parentObjectLogEntryId, parentObjectLogEntryDataId)
        If retVal <> -1 Then
            ConversationId = retVal
        End If
        Return retVal
    End Function


    Public Shared Sub SaveListForObject(ByVal provider As Provider, ByVal recordId As Integer, tableId As Enums.TableId, ByVal conversationItems As GartaNiaObjectList(Of Conversation), parentObjectLogEntryId As Int32, parentObjectLogEntryDataId As Int32)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        ' The provider is passed in again alongside the call made through it.
        provider.ConversationV2.SaveListForObject(provider, recordId, tableId, conversationItems, parentObjectLogEntryId, parentObjectLogEntryDataId)
    End Sub


    Public Shared Sub UpdateMentionedUsersIDs(provider As Provider, recordId As Integer, ByVal IDs As String)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        provider.ConversationV2.UpdateMentionedUsersIDs(recordId, IDs)
    End Sub


    ''' <summary>
    ''' The provider call takes previousLoadedPageMinDate before conversationLoadingInfo, the
    ''' reverse of this signature. conversationLoadingInfo is passed on by reference.
    ''' </summary>
    Public Shared Function LoadByParentAndPaging(provider As Provider, recordId As Integer, tableId As Enums.TableId, amountPerPage As Integer,
                                                 ByRef conversationLoadingInfo As ConversationLoadingInfo, previousLoadedPageMinDate As Date) As GartaNiaObjectList(Of Conversation)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.ConversationV2.LoadByParentAndPaging(recordId, tableId, amountPerPage, previousLoadedPageMinDate, conversationLoadingInfo)
    End Function


    ''' <summary>
    ''' Loads every entry for the parent with no paging, through the provider's LoadByParent.
    ''' </summary>
    Public Shared Function LoadByRecordIdAndType(provider As Provider, recordId As Integer, tableId As Enums.TableId) As GartaNiaObjectList(Of Conversation)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.ConversationV2.LoadByParent(recordId, tableId)
    End Function

#End Region

End Class
End Namespace
