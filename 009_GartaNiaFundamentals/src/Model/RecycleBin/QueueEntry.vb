' Models one queued recycle-bin job: what kind of items it acts on, its status, who created it, a
' cutoff date and filters by document type, direction and status. Entries come from Create or
' FromXml, and the provider's RecycleBinQueueEntry service saves and queries them. Only the
' semicolon-joined filter strings are serialized, not the lists, so callers run the
' Update...ListString methods before ToXml or Save. UpdateBeforeDate turns BeforeDateType into a
' concrete cutoff. Created and BeforeDate are kept in UTC, and each has a local-time wrapper
' property.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.RecycleBin
	<DebuggerDisplay("Id-{Id}; Type-{DocumentTypeListString}; Direction-{DocumentDirectionListString}; Status-{DocumentStatusListString}")>
	Public Class QueueEntry
		Inherits GartaNiaObject

#Region "Types"

		''' <summary>
		''' The values are powers of two, so they can be combined with Or; for example, Document Or
		''' Template is 5.
		''' </summary>
		<Flags()>
		Public Enum QueueEntryType
			Document = 1
			DocumentVersion = 2
			Template = 4
			DocumentFromRecycleBin = 8
		End Enum

		''' <summary>
		''' The Label attributes carry resource keys for display. Because this is a Flags enum, New
		''' Or InProgress combines to 3.
		''' </summary>
		<Flags()>
		Public Enum QueueEntryStatus
			<[Label]("@general_new")> [New] = 1
			<[Label]("@general_inprogress")> InProgress = 2
			<[Label]("@general_taskcompleted")> Completed = 4
			<[Label]("@documentflow_cancelled")> Cancelled = 8
		End Enum

		''' <summary>
		''' This enum is not a Flags enum: exactly one value picks the branch that UpdateBeforeDate
		''' uses to compute BeforeDate.
		''' </summary>
		Public Enum QueueEntryBeforeDateType

			<[Label]("@custom_none")> None = 0
			<[Label]("@QueueEntry_OneWeek")>
			OneWeek = 1
			<[Label]("@QueueEntry_OneMonth")>
			OneMonth = 2
			<[Label]("@QueueEntry_OneYear")>
			OneYear = 3
			<[Label]("@QueueEntry_ChooseDate")>
			SpecifyDate = 4
		End Enum

#End Region

#Region "Constructor"

		''' <summary>
		''' Lists and strings start empty rather than Nothing, so the Update methods and the
		''' IsNullOrEmpty checks in ToXml work on a fresh entry. Id stays 0, which marks the entry
		''' as unsaved, and BeforeDate keeps its default until it is set.
		''' </summary>
		Public Sub New(provider As Provider)
			MyBase.New(provider)

			BeforeDateType = QueueEntryBeforeDateType.SpecifyDate
			Status = QueueEntryStatus.[New]
			DocumentTypeList = New GartaNiaObjectList(Of DocumentType)()
			DocumentTypeListString = ""
			DocumentDirectionList = New GartaNiaObjectList(Of Enums.DocumentDirection)()
			DocumentDirectionListString = ""
			DocumentStatusList = New GartaNiaObjectList(Of DocumentStatus)()
			DocumentStatusListString = ""
		End Sub

#End Region

#Region "Properties"

		Public Property Id() As Integer
		Public Property Type() As QueueEntryType
		Public Property CreatedBy() As Integer
		Public Property CreatedBy_DisplayName As String
		Public Property Created() As Date

		''' <summary>
		''' The setter converts a local input to UTC. ToLocalTime treats a value of Unspecified kind
		''' as UTC.
		''' </summary>
		Public Property Create_LocalTime() As Date
			Get
				Return Created.ToLocalTime()
			End Get
			Set(value As Date)
				Created = value.ToUniversalTime()
			End Set
		End Property

		Public Property BeforeDate() As Date

		''' <summary>
		''' Same UTC storage rule as Create_LocalTime. UpdateBeforeDate reads this property to find
		''' the chosen local day.
		''' </summary>
		Public Property BeforeDate_LocalTime() As Date
			Get
				Return BeforeDate.ToLocalTime()
			End Get
			Set(value As Date)
				BeforeDate = value.ToUniversalTime()
			End Set
		End Property

		Public Property BeforeDateType() As QueueEntryBeforeDateType
		Public Property Status() As QueueEntryStatus
		Public Property DocumentTypeList() As GartaNiaObjectList(Of DocumentType)
		Public Property DocumentTypeListString() As String
		Public Property DocumentDirectionList() As GartaNiaObjectList(Of Enums.DocumentDirection)
		Public Property DocumentDirectionListString() As String
		Public Property DocumentStatusList() As GartaNiaObjectList(Of DocumentStatus)
		Public Property DocumentStatusListString() As String

#End Region


#Region "Methods"

		''' <summary>
		''' Enums are written as their integer values. Empty strings are omitted, so FromXml leaves
		''' the constructor's "" defaults in place.
		''' </summary>
		Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
			Dim element = MyBase.ToXml(parentElement)
			SetAttribute(element, "id", Id)
			SetAttribute(element, "type", DirectCast(Type, Integer))
			SetAttribute(element, "createdBy", CreatedBy)
			If (Not String.IsNullOrEmpty(CreatedBy_DisplayName)) Then
				SetAttribute(element, "createdBy_DisplayName", CreatedBy_DisplayName)
			End If
			SetAttribute(element, "created", Created)
			SetAttribute(element, "beforeDate", BeforeDate)
			SetAttribute(element, "beforeDateType", DirectCast(BeforeDateType, Integer))
			SetAttribute(element, "status", DirectCast(Status, Integer))
			If (Not String.IsNullOrEmpty(DocumentTypeListString)) Then
				SetAttribute(element, "documentTypeListString", DocumentTypeListString)
			End If
			If (Not String.IsNullOrEmpty(DocumentDirectionListString)) Then
				SetAttribute(element, "documentDirectionListString", DocumentDirectionListString)
			End If
			If (Not String.IsNullOrEmpty(DocumentStatusListString)) Then
				SetAttribute(element, "documentStatusListString", DocumentStatusListString)
			End If
			Return element
		End Function

		''' <summary>
		''' The integer casts do not check that the value is a defined enum member. The three list
		''' properties stay empty here even when their strings are present.
		''' </summary>
		Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As QueueEntry
			Dim result = New QueueEntry(provider) With {
				.Id = GetInteger(currentElement, "id"),
				.Type = DirectCast(GetInteger(currentElement, "type"), QueueEntryType),
				.CreatedBy = GetInteger(currentElement, "createdBy")
			}
			If (currentElement.HasAttribute("createdBy_DisplayName")) Then
				result.CreatedBy_DisplayName = GetString(currentElement, "createdBy_DisplayName")
			End If
			result.Created = GetDate(currentElement, "created")
			result.BeforeDate = GetDate(currentElement, "beforeDate")
			result.BeforeDateType = DirectCast(GetInteger(currentElement, "beforeDateType"), QueueEntryBeforeDateType)
			result.Status = DirectCast(GetInteger(currentElement, "status"), QueueEntryStatus)
			If (currentElement.HasAttribute("documentTypeListString")) Then
				result.DocumentTypeListString = GetString(currentElement, "documentTypeListString")
			End If
			If (currentElement.HasAttribute("documentDirectionListString")) Then
				result.DocumentDirectionListString = GetString(currentElement, "documentDirectionListString")
			End If
			If (currentElement.HasAttribute("documentStatusListString")) Then
				result.DocumentStatusListString = GetString(currentElement, "documentStatusListString")
			End If
			Return result
		End Function

		''' <summary>
		''' The entry is owned by the provider's current user. BeforeDate starts at the current UTC
		''' instant, so a later UpdateBeforeDate under SpecifyDate keeps "now".
		''' </summary>
		Public Shared Function Create(provider As Provider, type As QueueEntryType) As QueueEntry
			Return New QueueEntry(provider) With {
				.Type = type,
				.CreatedBy = provider.UserId,
				.BeforeDate = Date.UtcNow,
				.BeforeDateType = QueueEntryBeforeDateType.SpecifyDate,
				.Status = QueueEntryStatus.[New]
			}
		End Function

		''' <summary>
		''' The service returns the stored id, or -1 on failure. On -1 the Id is left unchanged, so
		''' an entry that fails its first save still reports IsNewObject.
		''' </summary>
		Public Function Save(Optional deletedDocumentsIds As String = "") As Integer
			Dim result = Provider.RecycleBinQueueEntry.Save(Me, deletedDocumentsIds)
			If (result <> -1) Then
				Id = result
			End If
			Return result
		End Function

		''' <summary>
		''' Each shared loader rejects a Nothing provider. The instance methods below use the
		''' inherited Provider with no such check.
		''' </summary>
		Public Shared Function LoadAll(provider As Provider, type As QueueEntryType, status As QueueEntryStatus) As GartaNiaObjectList(Of QueueEntry)
			If (provider Is Nothing) Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.RecycleBinQueueEntry.LoadAll(type, status)
		End Function

		Public Shared Function LoadById(provider As Provider, id As Integer) As QueueEntry
			If (provider Is Nothing) Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.RecycleBinQueueEntry.LoadById(id)
		End Function

		''' <summary>
		''' Validate if all documents specified in the provided list are in the deletion queue in recycle bin
		''' </summary>
		Public Shared Function AllDocumentsInDeletionQueue(provider As Provider, documentIDsList As String) As Boolean
			If (provider Is Nothing) Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.RecycleBinQueueEntry.AllDocumentsInDeletionQueue(documentIDsList)
		End Function

		''' <summary>
		''' Validate if all documents specified in the provided list are deleted from the recycle bin
		''' </summary>
		Public Shared Function AllDocumentsAreDeletedFromRB(provider As Provider, documentIDsList As String) As Boolean
			If (provider Is Nothing) Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.RecycleBinQueueEntry.AllDocumentsAreDeletedFromRB(documentIDsList)
		End Function

		''' <summary>
		''' Return list of document versions by given queue entry id and offset last document version id
		''' </summary>
		Public Function LoadDocumentIdList(lastDocumentId As Integer) As GartaNiaObjectList(Of Integer)
			Return Provider.RecycleBinQueueEntry.LoadDocumentIdList(Id, lastDocumentId)
		End Function

		''' <summary>
		''' Return list of deleted document ids by given queue entry id and offset last document id
		''' </summary>
		Public Function LoadDocumentIdListDeletedFromRecycleBin(lastDocumentId As Integer) As GartaNiaObjectList(Of Integer)
			Return Provider.RecycleBinQueueEntry.LoadDocumentIdListDeletedFromRecycleBin(Id, lastDocumentId)
		End Function

		''' <summary>
		''' Return True if at least one version of document has been deleted successfully
		''' </summary>
		Public Function DeleteDocumentFromRecycleBinQueue(documentId As Integer) As Boolean
			' Only documentId is passed on; this entry's Id is not.
			Return Provider.RecycleBinQueueEntry.DeleteDocumentFromRecycleBinQueue(documentId)
		End Function

		''' <summary>
		''' Hides the base Clone to return a typed result. This depends on the base Clone producing
		''' a QueueEntry instance.
		''' </summary>
		Public Shadows Function Clone() As QueueEntry
			Return DirectCast(MyBase.Clone(), QueueEntry)
		End Function


		''' <summary>
		''' Id 0 means not yet persisted; Save assigns the real id.
		''' </summary>
		Public Overrides ReadOnly Property IsNewObject As Boolean
			Get
				Return Id = 0
			End Get
		End Property

		''' <summary>
		''' Rebuilt from scratch each call, with a trailing separator: types 3 and 7 give "3;7;",
		''' and an empty list gives "".
		''' </summary>
		Public Sub UpdateDocumentTypeListString()
			DocumentTypeListString = ""
			For Each docType In DocumentTypeList
				DocumentTypeListString += docType.DocumentTypeId.ToString() + ";"
			Next

		End Sub

		''' <summary>
		''' Each direction is stored as its enum integer value, followed by ";".
		''' </summary>
		Public Sub UpdateDocumentDirectionListString()
			DocumentDirectionListString = ""
			For Each docDirection In DocumentDirectionList
				DocumentDirectionListString += CInt(docDirection).ToString() + ";"
			Next
		End Sub

		''' <summary>
		''' Status ids are joined as "id;" in list order, in the same format as the type string.
		''' </summary>
		Public Sub UpdateDocumentStatusListString()
			DocumentStatusListString = ""
			For Each docStatus In DocumentStatusList
				DocumentStatusListString += docStatus.DocumentStatusId.ToString() + ";"
			Next
		End Sub

		''' <summary>
		''' The cutoff for each relative option is the last second of a local day, then converted to
		''' UTC. For OneWeek, if today is the 10th, day 3 at 00:00 plus one day minus one second
		''' gives 23:59:59 local on the 3rd.
		''' </summary>
		Public Sub UpdateBeforeDate()
			Select Case BeforeDateType
				Case QueueEntryBeforeDateType.None
					' A far-future value, so every item falls before it. It is not converted to
					' UTC.
					BeforeDate = New Date(9999, 1, 1)
				Case QueueEntryBeforeDateType.OneWeek
					BeforeDate = CDate(Date.Now.Date.AddDays(-7).AddDays(1).AddSeconds(-1)).ToUniversalTime()
				Case QueueEntryBeforeDateType.OneMonth
					' AddMonths clamps to month length, so a date in March past the 28th steps
					' back to the end of February.
					BeforeDate = CDate(Date.Now.Date.AddMonths(-1).AddDays(1).AddSeconds(-1)).ToUniversalTime()
				Case QueueEntryBeforeDateType.OneYear
					BeforeDate = CDate(Date.Now.Date.AddYears(-1).AddDays(1).AddSeconds(-1)).ToUniversalTime()
				Case QueueEntryBeforeDateType.SpecifyDate
					' If the chosen day is today, the cutoff is the current instant. Otherwise, a
					' chosen day of the 5th at 14:00 becomes 23:59:59 local on the 5th.
					If BeforeDate_LocalTime.Date = Date.Now.Date Then
						BeforeDate = Date.UtcNow()
					Else
						BeforeDate = CDate(BeforeDate_LocalTime.Date.AddDays(1).AddSeconds(-1)).ToUniversalTime()
					End If
			End Select
		End Sub

#End Region

	End Class

End Namespace
