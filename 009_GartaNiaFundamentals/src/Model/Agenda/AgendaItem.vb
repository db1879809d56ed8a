Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Agenda
	''' <summary>
	''' Represents an agenda item.
	''' </summary>
	''' <remarks></remarks>
	Public Class AgendaItem
		Inherits GartaNiaObject

#Region "Fields"

		Private _AgendaItemId As Integer
		Private _FileId As Integer
		Private _CommitteeId As Integer
		Private _CommitteeName As String = String.Empty
		Private _Committee As Committee
		''' <summary>
		''' Starts at -1 rather than 0, so an item whose folder type was never set differs from one
		''' set to the enum's zero value.
		''' </summary>
		Private _FolderType As Enums.AgendaCommitteeChild = -1
		' meeting id used in this object. the meetings Id value
		Private _MeetingId As Integer
		Private _Meeting As AgendaMeeting
		Private _DocumentId As Integer
		Private _DocumentVersionId As Integer
		Private _FamilyAgendaItemId As Integer
		Private _AgendaItemType As Enums.AgendaItemType
		Private _LockedType As Enums.AgendaLockedType = 0
		''' <summary>
		''' Neither this limit nor ClosedTitleMaxLength is enforced by the Title or ClosedTitle
		''' setters; callers must check before saving.
		''' </summary>
		Public Const TitleMaxLength As Integer = 300
		Private _Title As String = String.Empty
		Private _Description As String = String.Empty
		Private _Responsible As Integer
		Private _ResponsibleUserName As String = String.Empty
		Private _ResponsibleUserAccount As String = String.Empty
		Private _ResponsibleUserInitails As String = String.Empty
		Private _DecisionId As Integer   'Decision is now part of the AgendaItem (with same id)
		Private _Sorting As Integer

		Public Const ClosedTitleMaxLength As Integer = 300
		Private _ClosedTitle As String = String.Empty

		Private _FixedAgendaItemId As Integer = 0

		''' <summary>
		''' True if the agendaitem must end onto the very top of a page. (Can not be mixed with other viewpoints).
		''' </summary>
		''' <remarks></remarks>
		Private _PageBreak As Boolean

#End Region

#Region "Constructors and Factory Methods"

		''' <summary>
		''' Initializes a new instance of the <see cref="AgendaItem" /> class.
		''' </summary>
		''' <param name="provider">The provider used to load referenced objects.</param>
		''' <remarks></remarks>
		Friend Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Creates a new instance of the <see cref="AgendaItem" /> class.
		''' </summary>
		''' <param name="provider">The provider used to load referenced objects.</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function Create(ByVal provider As Provider) As AgendaItem

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return New AgendaItem(provider)

		End Function

#End Region

#Region "Properties"

		''' 	<summary>
		''' 		Gets or sets the unique identifier.
		'''     </summary>
		''' <value>The unique identifier.</value>
		''' <remarks></remarks>
		Public Property AgendaItemId() As Integer
			Get
				Return _AgendaItemId
			End Get
			Set(ByVal value As Integer)
				_AgendaItemId = value
			End Set
		End Property

		''' 	<summary>
		''' 		Gets or sets the file id.
		'''     </summary>
		''' <value></value>
		''' <remarks></remarks>
		Public Property FileId() As Integer
			Get
				Return _FileId
			End Get
			Set(ByVal value As Integer)
				_FileId = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the id of the committee the agenda item belongs to.
		''' </summary>
		''' <value></value>
		''' <returns>The id of the committee.</returns>
		''' <remarks>Setting the value clears the loaded committee.</remarks>
		Public Property CommitteeId() As Integer
			Get
				Return _CommitteeId
			End Get
			Set(ByVal value As Integer)
				_CommitteeId = value
				' Dropping the cached committee makes the next Committee(True) load the committee
				' for the new id.
				_Committee = Nothing
			End Set
		End Property

		Public Property CommitteeName() As String
			Get
				Return _CommitteeName
			End Get
			Set(ByVal value As String)
				_CommitteeName = value
			End Set
		End Property

		''' <summary>
		''' Gets the committee the agenda item belongs to.
		''' </summary>
		''' <param name="loadIfNotLoaded">Loads the committee if it is not loaded yet.</param>
		''' <returns>The committee of the agenda item.</returns>
		''' <remarks></remarks>
		Default Public ReadOnly Property Committee(ByVal loadIfNotLoaded As Boolean) As Committee
			Get
				' Committee is the default property, so item(True) is the same as
				' item.Committee(True). It returns Nothing when CommitteeId is 0 or less, or when
				' nothing is cached and loadIfNotLoaded is False. A loaded committee stays cached
				' until CommitteeId is set.
				If _Committee Is Nothing AndAlso CommitteeId > 0 Then
					If loadIfNotLoaded Then
						If TypeOf Provider Is Providers.WebService.Provider Then
							' With a web service provider the load runs on a clone that is
							' disposed right after, so the item's own provider is not used for the
							' request.
							Dim _provider As Providers.WebService.Provider = DirectCast(Provider, Providers.WebService.Provider).Clone
							Try
								_Committee = Agenda.Committee.LoadById(_provider, CommitteeId)
							Finally
								If _provider IsNot Nothing Then _provider.Dispose()
								_provider = Nothing
							End Try
						Else
							_Committee = Agenda.Committee.LoadById(Provider, CommitteeId)
						End If
					End If
				End If

				Return _Committee
			End Get
		End Property

		Public Property FolderType() As Enums.AgendaCommitteeChild
			Get
				Return _FolderType
			End Get
			Set(ByVal value As Enums.AgendaCommitteeChild)
				_FolderType = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the id of the meeting the agenda item belongs to.
		''' </summary>
		''' <value></value>
		''' <returns>The id of the meeting.</returns>
		''' <remarks>Setting the value clears the loaded meeting.</remarks>
		Public Property MeetingId() As Integer
			Get
				Return _MeetingId
			End Get
			Set(ByVal value As Integer)
				_MeetingId = value
				' A new id drops the loaded meeting, so Meeting(True) loads the matching one.
				_Meeting = Nothing
			End Set
		End Property

		''' <summary>
		''' Gets the meeting the agenda item belongs to.
		''' </summary>
		''' <param name="loadIfNotLoaded">Loads the meeting if it is not loaded yet.</param>
		''' <returns>The meeting of the agenda item.</returns>
		''' <remarks></remarks>
		Public ReadOnly Property Meeting(ByVal loadIfNotLoaded As Boolean) As AgendaMeeting
			Get
				' Returns Nothing when MeetingId is 0 or less, or when nothing is cached and
				' loadIfNotLoaded is False. A loaded meeting stays cached until MeetingId is set.
				If _Meeting Is Nothing AndAlso MeetingId > 0 Then
					If loadIfNotLoaded Then
						If TypeOf Provider Is Providers.WebService.Provider Then
							Dim _provider As Providers.WebService.Provider = DirectCast(Provider, Providers.WebService.Provider).Clone
							Try
								_Meeting = AgendaMeeting.LoadById(_provider, MeetingId, False)
							Finally
								If _provider IsNot Nothing Then _provider.Dispose()
								_provider = Nothing
							End Try
						Else
							_Meeting = AgendaMeeting.LoadById(Provider, MeetingId, False)
						End If
					End If
				End If

				Return _Meeting
			End Get
		End Property

		''' 	<summary>
		''' 		Gets or sets the document id.
		'''     </summary>
		''' <value></value>
		''' <remarks></remarks>
		Public Property DocumentId() As Integer
			Get
				Return _DocumentId
			End Get
			Set(ByVal value As Integer)
				_DocumentId = value
			End Set
		End Property

		''' 	<summary>
		''' 		Gets or sets the document version id.
		'''     </summary>
		''' <value></value>
		''' <remarks></remarks>
		Public Property DocumentVersionId() As Integer
			Get
				Return _DocumentVersionId
			End Get
			Set(ByVal value As Integer)
				_DocumentVersionId = value
			End Set
		End Property

		''' 	<summary>
		''' 		Gets or sets the family agenda item id.
		'''     </summary>
		''' <value></value>
		''' <remarks></remarks>
		Public Property FamilyAgendaItemId() As Integer
			Get
				Return _FamilyAgendaItemId
			End Get
			Set(ByVal value As Integer)
				_FamilyAgendaItemId = value
			End Set
		End Property

		' decision or agenda item
		Public Property AgendaItemType() As Enums.AgendaItemType
			Get
				Return _AgendaItemType
			End Get
			Set(ByVal value As Enums.AgendaItemType)
				_AgendaItemType = value
			End Set
		End Property

		''' <summary>
		''' Property for the locked/unlocked state. Every state is saved togther with an action, that
		''' is the cause of the change of state.
		''' </summary>
		''' <value>AgendaLockedType</value>
		''' <returns>AgendaLockedType</returns>
		Public Property LockedType() As Enums.AgendaLockedType
			Get
				Return _LockedType
			End Get
			Set(ByVal value As Enums.AgendaLockedType)
				_LockedType = value
			End Set
		End Property

		''' <summary>
		''' Property for the title of the AgendaItem
		''' </summary>
		''' <value>String</value>
		''' <returns>String</returns>
		Public Property Title() As String
			Get
				Return _Title
			End Get
			Set(ByVal value As String)
				_Title = value
			End Set
		End Property

		''' <summary>
		''' Property for the text of the AgendaItem
		''' </summary>
		''' <value>String</value>
		''' <returns>String</returns>
		Public Property Description() As String
			Get
				Return _Description
			End Get
			Set(ByVal value As String)
				_Description = value
			End Set
		End Property

		''' <summary>
		''' Property for the id of the user responsible for the AgendaItem
		''' </summary>
		''' <value>Integer</value>
		''' <returns>Integer</returns>
		Public Property Responsible() As Integer
			Get
				Return _Responsible
			End Get
			Set(ByVal value As Integer)
				_Responsible = value
			End Set
		End Property

		''' <summary>
		''' Property for the name of the user responsible for the AgendaItem
		''' </summary>
		''' <value>String</value>
		''' <returns>String</returns>
		Public Property ResponsibleUserName() As String
			Get

				' The getter replaces Nothing with an empty string and keeps it, so it never
				' returns Nothing. The same holds for ResponsibleUserAccount and
				' ResponsibleUserInitails.
				If _ResponsibleUserName Is Nothing Then
					_ResponsibleUserName = String.Empty
				End If

				Return _ResponsibleUserName
			End Get
			Set(ByVal value As String)
				_ResponsibleUserName = value
			End Set
		End Property

		''' <summary>
		''' Used in XML to store the UserAccount of the responsible.
		''' </summary>
		''' <value>String</value>
		''' <returns>String</returns>
		Public Property ResponsibleUserAccount() As String
			Get

				If _ResponsibleUserAccount Is Nothing Then
					_ResponsibleUserAccount = String.Empty
				End If

				Return _ResponsibleUserAccount
			End Get
			Set(ByVal value As String)
				_ResponsibleUserAccount = value
			End Set
		End Property

		Public Property ResponsibleUserInitails As String
			Get

				If _ResponsibleUserInitails Is Nothing Then
					_ResponsibleUserInitails = String.Empty
				End If

				Return _ResponsibleUserInitails
			End Get
			Set(value As String)
				_ResponsibleUserInitails = value
			End Set

		End Property
		''' <summary>
		''' Property for the decision id of the AgendaItem
		''' </summary>
		''' <value>Integer</value>
		''' <returns>Integer</returns>
		Public Property DecisionId() As Integer
			Get
				Return _DecisionId
			End Get
			Set(ByVal value As Integer)
				_DecisionId = value
			End Set
		End Property

		''' <summary>
		''' Property for the Sorting of the AgendaItem
		''' </summary>
		''' <value>Integer</value>
		''' <returns>Integer</returns>
		Public Property Sorting() As Integer
			Get
				Return _Sorting
			End Get
			Set(ByVal value As Integer)
				_Sorting = value
			End Set
		End Property

		''' <summary>
		''' Property for the closed title of the AgendaItem
		''' </summary>
		''' <value>String</value>
		''' <returns>String</returns>
		Public Property ClosedTitle() As String
			Get
				Return _ClosedTitle
			End Get
			Set(ByVal value As String)
				_ClosedTitle = value
			End Set
		End Property

		''' <summary>
		''' Copies this AgendaItemId from the FixedAgendaItem entry.
		''' </summary>
		''' <value></value>
		''' <remarks></remarks>
		Public Property FixedAgendaItemId() As Integer
			Get
				Return _FixedAgendaItemId
			End Get
			Set(ByVal value As Integer)
				_FixedAgendaItemId = value
			End Set
		End Property

		Public ReadOnly Property IsCreatedFromFixedAgendaitem() As Boolean
			Get
				' FixedAgendaItemId defaults to 0, so only a positive id marks an item made from a
				' fixed agenda item.
				Return FixedAgendaItemId > 0
			End Get
		End Property

		Public Property PageBreak() As Boolean
			Get
				Return _PageBreak
			End Get
			Set(ByVal value As Boolean)
				_PageBreak = value
			End Set
		End Property

#End Region

#Region "XML"

		''' <summary>
		''' Creates a new <see cref="XmlElement" /> and appends this object to the <paramref name="parentElement" />.
		''' </summary>
		''' <param name="parentElement">The <see cref="XmlElement" /> to which this object is appended.</param>
		''' <returns>The created <see cref="XmlElement" />.</returns>
		''' <remarks></remarks>
		Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

			Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

			SetAttribute(currentElement, "agendaItemId", AgendaItemId)
			SetAttribute(currentElement, "fileId", FileId)
			SetAttribute(currentElement, "committeeId", CommitteeId)
			SetAttribute(currentElement, "committeeName", CommitteeName)
			SetAttribute(currentElement, "folderType", FolderType)
			SetAttribute(currentElement, "meetingId", MeetingId)
			SetAttribute(currentElement, "documentId", DocumentId)
			SetAttribute(currentElement, "documentVersionId", DocumentVersionId)
			SetAttribute(currentElement, "familyAgendaItemId", FamilyAgendaItemId)
			SetAttribute(currentElement, "agendaItemType", AgendaItemType)
			SetAttribute(currentElement, "lockedType", LockedType)
			SetAttribute(currentElement, "title", Title)
			SetAttribute(currentElement, "description", Description)
			SetAttribute(currentElement, "responsible", Responsible)
			SetAttribute(currentElement, "responsibleUserName", ResponsibleUserName)
			' Account and initials are written only when non-empty and pass through
			' RemoveIllegalXMLChars; the other strings are written as they are. FromXml leaves
			' both empty when the attribute is missing.
			If String.IsNullOrEmpty(ResponsibleUserAccount) = False Then SetAttribute(currentElement, "responsibleUserAccount", StringHelperFunctions.String.RemoveIllegalXMLChars(ResponsibleUserAccount))

			If String.IsNullOrEmpty(ResponsibleUserInitails) = False Then SetAttribute(currentElement, "responsibleUserInitails", StringHelperFunctions.String.RemoveIllegalXMLChars(ResponsibleUserInitails))
			SetAttribute(currentElement, "decisionId", DecisionId)
			SetAttribute(currentElement, "sorting", Sorting)
			SetAttribute(currentElement, "closedTitle", ClosedTitle)
			SetAttribute(currentElement, "fixedAgendaItemId", FixedAgendaItemId)
			SetAttribute(currentElement, "pageBreak", PageBreak)

			' Serializing can call the provider, because Meeting(True) loads the meeting when it
			' is not cached. The second call returns the cached object, so at most one load
			' happens.
			If Meeting(True) IsNot Nothing Then Meeting(True).ToXml(currentElement, "meeting")

			Return currentElement

		End Function

		''' <summary>
		''' Converts an XML element to a <see cref="AgendaItem" /> object.
		''' </summary>
		''' <param name="provider">Represents the provider to be used by the new object.</param>
		''' <param name="currentElement">The current element to be converted to a new <see cref="AgendaItem" /> object.</param>
		''' <returns>An AgendaItem object generated from data of the current element.</returns>
		''' <remarks></remarks>
		Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As AgendaItem

			' Case-insensitive tag check, so "agendaitem" is accepted as well as "AgendaItem".
			If currentElement.Name.ToLower <> GetType(AgendaItem).Name.ToLower Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(AgendaItem).Name, currentElement.Name))
			End If

			Dim obj As New AgendaItem(provider)
			With obj
				.AgendaItemId = SerializableObject.GetInteger(currentElement, "agendaItemId")
				.FileId = SerializableObject.GetInteger(currentElement, "fileId")
				' Setting CommitteeId and MeetingId through their properties clears any cached
				' committee or meeting, so _Meeting can only be assigned after MeetingId, as done
				' below.
				.CommitteeId = SerializableObject.GetInteger(currentElement, "committeeId")
				.CommitteeName = SerializableObject.GetString(currentElement, "committeeName")
				.FolderType = SerializableObject.GetInteger(currentElement, "folderType")
				.MeetingId = SerializableObject.GetInteger(currentElement, "meetingId")
				.DocumentId = SerializableObject.GetInteger(currentElement, "documentId")
				.DocumentVersionId = SerializableObject.GetInteger(currentElement, "documentVersionId")
				.FamilyAgendaItemId = SerializableObject.GetInteger(currentElement, "familyAgendaItemId")
				' Integers go into the enum properties without a range check; any number in the
				' XML is accepted.
				.AgendaItemType = SerializableObject.GetInteger(currentElement, "agendaItemType")
				.LockedType = SerializableObject.GetInteger(currentElement, "lockedType")
				.Title = SerializableObject.GetString(currentElement, "title")
				.Description = SerializableObject.GetString(currentElement, "description")
				.Responsible = SerializableObject.GetInteger(currentElement, "responsible")
				.ResponsibleUserName = SerializableObject.GetString(currentElement, "responsibleUserName")
				If currentElement.Attributes("responsibleUserAccount") IsNot Nothing Then .ResponsibleUserAccount = SerializableObject.GetString(currentElement, "responsibleUserAccount")
				If currentElement.Attributes("responsibleUserInitails") IsNot Nothing Then .ResponsibleUserInitails = SerializableObject.GetString(currentElement, "responsibleUserInitails")
				.DecisionId = SerializableObject.GetInteger(currentElement, "decisionId")
				.Sorting = SerializableObject.GetInteger(currentElement, "sorting")
				.ClosedTitle = SerializableObject.GetString(currentElement, "closedTitle")
				.FixedAgendaItemId = SerializableObject.GetInteger(currentElement, "fixedAgendaItemId")
				' Optional attribute; without it PageBreak stays False.
				If currentElement.Attributes("pageBreak") IsNot Nothing Then .PageBreak = SerializableObject.GetBoolean(currentElement, "pageBreak")

				' The nested meeting is read only when the provider is not an offline provider. It
				' is assigned to _Meeting directly because setting MeetingId clears the cached
				' meeting. The first child of the "meeting" element is taken as the AgendaMeeting
				' element.
				If currentElement("meeting") IsNot Nothing AndAlso TypeOf provider IsNot Providers.Offline.Provider Then
					._Meeting = AgendaMeeting.FromXml(provider, currentElement("meeting").FirstChild)
				End If

			End With

			Return obj

		End Function

#End Region

#Region "Clone"

		''' <summary>
		''' Creates a new object that is a copy of the current instance.
		''' </summary>
		''' <returns>A new object that is a copy of this instance.</returns>
		''' <remarks></remarks>
		Public Shadows Function Clone() As AgendaItem
			' Shadows rather than Overrides: through a GartaNiaObject reference the base Clone runs
			' and returns the base type.
			Return DirectCast(MyBase.Clone, AgendaItem)
		End Function

#End Region

#Region " Methods "

		Public Shared Function ConvertFromAgendaItemForMerge(item As Agenda.AgendaItemForMerge) As AgendaItem
			If item Is Nothing Then Return Nothing

			' The result has no provider and carries values only. CommitteeId, CommitteeName,
			' MeetingId, FolderType (-1), DocumentVersionId, FamilyAgendaItemId, FixedAgendaItemId
			' and PageBreak are not copied and keep their defaults.
			Dim newItem As New AgendaItem(Nothing)

			newItem.AgendaItemId = item.AgendaItemId
			newItem.DocumentId = item.DocumentId
			newItem.AgendaItemType = item.AgendaItemType
			newItem.LockedType = item.LockedType
			newItem.Title = item.Title
			newItem.Description = item.Description
			newItem.Responsible = item.Responsible
			newItem.ResponsibleUserName = item.ResponsibleUserName
			newItem.ResponsibleUserInitails = item.ResponsibleUserInitails
			newItem.ResponsibleUserAccount = item.ResponsibleUserAccount
			newItem.DecisionId = item.DecisionId
			newItem.Sorting = item.Sorting
			newItem.ClosedTitle = item.ClosedTitle
			newItem.FileId = item.FileId
			Return newItem
		End Function
		''' <summary>
		''' Saves a new or updates (if exists) the selected agendaitem in the meetings object.
		''' Can also log the action in the history table based on the 'logAction' parameter.
		''' </summary>
		''' <param name="provider">Provider holding the connector.</param>
		''' <param name="agendaItem">AgendaItem to save.</param>
		''' <param name="logAction">Check it the action should be logged in the AgendaItemHistory or not.</param>
		''' <param name="action">The type of action, if the action should be logged.</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function Save(ByVal provider As Provider, ByVal agendaItem As AgendaItem, ByVal logAction As Boolean, Optional action As Enums.AgendaItemHistoryAction = Nothing) As Integer

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			' When action is omitted it arrives as the zero value of AgendaItemHistoryAction.
			Return provider.AgendaItem.Save(agendaItem, logAction, action)
		End Function

		Public Function Save(ByVal logAction As Boolean, Optional action As Enums.AgendaItemHistoryAction = Nothing) As Integer
			' Writes the returned id back, so a new item keeps its id for later saves and for
			' Delete.
			AgendaItemId = Provider.AgendaItem.Save(Me, logAction, action)
			Return AgendaItemId
		End Function

		''' <summary>
		''' Deletes the <paramref name="agendaItemId" /> and all its references and reference records.
		''' </summary>
		''' <param name="provider">The provider used to delete the agenda item.</param>
		''' <param name="agendaItemId">The id of the agenda item to delete.</param>
		''' <remarks></remarks>
		Public Shared Sub Delete(ByVal provider As Provider, ByVal agendaItemId As Integer)

			provider.AgendaItem.Delete(agendaItemId)

		End Sub

		''' <summary>
		''' Deletes this object and its references and reference records.
		''' </summary>
		Public Sub Delete()

			' Items with AgendaItemId 0 or less are skipped without calling the provider.
			If AgendaItemId > 0 Then
				Provider.AgendaItem.Delete(AgendaItemId)
			End If

		End Sub

		''' <summary>
		''' Public method for loading an <see cref="AgendaItem">item</see> (meeting node) by ID.
		''' </summary>
		''' <param name="provider">AgendaItemProvider is used when loading the item from persistant storage.</param>
		''' <param name="agendaItemId">The ID of the iteM to load.</param>
		''' <returns><see cref="AgendaItem"></see></returns>
		''' <remarks>Is used from outside and inside this assembly.</remarks>
		Public Shared Function LoadById(ByVal provider As Provider, ByVal agendaItemId As Integer) As AgendaItem

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			' Ids of 0 or less return Nothing without calling the provider, because the function
			' ends with no Return.
			If agendaItemId > 0 Then
				Return provider.AgendaItem.LoadById(agendaItemId)
			End If

		End Function

		''' <summary>
		''' Public method for loading an <see cref="AgendaItem">item</see> (meeting node) by ID.
		''' </summary>
		''' <param name="provider">AgendaItemProvider is used when loading the item from persistant storage.</param>
		''' <param name="decisionId">The ID of the iteM to load.</param>
		''' <returns><see cref="AgendaItem"></see></returns>
		''' <remarks>Is used from outside and inside this assembly.</remarks>
		Public Shared Function LoadByDecisionId(ByVal provider As Provider, ByVal decisionId As Integer) As AgendaItem

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			' Same rule as LoadById: a decisionId of 0 or less returns Nothing.
			If decisionId > 0 Then
				Return provider.AgendaItem.LoadByDecisionId(decisionId)
			End If

		End Function

		''' <summary>
		''' Copies the <paramref name="agendaItem" /> to an additional <paramref name="newCommitteeId" /> meeting.
		''' </summary>
		''' <param name="provider">The provider used to copy the selected agendaitem to a new meeting.</param>
		''' <param name="agendaItem">Represents the agenda item being moved.</param>
		''' <param name="newCommitteeId">Represents the new committee id to which the agendaItem is copied to.</param>
		''' <returns>The new AgendaItem Id to which the Agenda Item has been copied to.</returns>
		''' <remarks></remarks>
		Public Shared Function CopyToAdditionalCommittee(ByVal provider As Provider, ByVal agendaItem As AgendaItem, ByVal newCommitteeId As Integer) As Integer

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return provider.AgendaItem.CopyToAdditionalCommittee(agendaItem, newCommitteeId)

		End Function

		''' <summary>
		''' Copies an agenda item to the outbox folder by using the agenda Item id.
		''' That operation is used for copying a decision to the all decision papper,
		''' when a decision is decided.
		''' </summary>
		''' <param name="provider">The provider used to load the agenda item.</param>
		''' <param name="agendaItemId">Used to define the agenda item to copy.</param>
		''' <returns>The identifier of the new agenda item (the copy).</returns>
		''' <remarks></remarks>
		Public Shared Function CopyToOutbox(ByVal provider As Provider, ByVal agendaItemId As Integer) As Integer

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return provider.AgendaItem.CopyToOutbox(agendaItemId)

		End Function

		''' <summary>
		''' Copies the selected <paramref name="agendaItemId" /> to a newCommitteeId into the committee draft folder and updates the original's file id to the new
		''' copied agendaitem file id.
		''' </summary>
		''' <param name="provider">The provider used to copy the selected agendaItemId to another meeting.</param>
		''' <param name="agendaItemId">Represents the agendaitem being moved.</param>
		''' <param name="newCommitteeId">Represents the new committee id by which the agendaitem is to be copied to.</param>
		''' <remarks></remarks>
		Public Shared Sub MoveToOtherCommitteeDraft(ByVal provider As Provider, ByVal agendaItemId As Integer, ByVal newCommitteeId As Integer)

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			provider.AgendaItem.MoveToOtherCommitteeDraft(agendaItemId, newCommitteeId)

		End Sub

		''' <summary>
		''' Copies the selected <paramref name="agendaItemId" /> to a newCommitteeId into the committee agenda queue folder and updates the original's file id to the new
		''' copied agendaitem file id.
		''' </summary>
		''' <param name="provider">The provider used to copy the selected agendaItemId to another meeting.</param>
		''' <param name="agendaItemId">Represents the agendaItemId being moved.</param>
		''' <param name="newCommitteeId">Represents the new committee id by which the agendaitem is to be copied to.</param>
		''' <remarks></remarks>
		Public Shared Sub MoveToOtherCommitteeQueue(ByVal provider As Provider, ByVal agendaItemId As Integer, ByVal newCommitteeId As Integer)

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			'Move agenda to new committee
			provider.AgendaItem.MoveToOtherCommitteeQueue(agendaItemId, newCommitteeId)

		End Sub


		''' <summary>
		''' Copies <paramref name="agendaItemId" /> to meetingId.
		''' </summary>
		''' <param name="provider">The provider used to copy the selected agendaitemId to another meeting.</param>
		''' <param name="agendaItemId">Represents the agendaitem being moved.</param>
		''' <param name="meetingId">Represents the parent folder id of the node by which the document should be copied to.</param>
		''' <remarks></remarks>
		Public Shared Sub MoveToMeeting(ByVal provider As Provider, ByVal agendaItemId As Integer, ByVal meetingId As Integer)

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			provider.AgendaItem.MoveToMeeting(agendaItemId, meetingId)

		End Sub


		''' <summary>
		''' Moves the selected <paramref name="agendaItemId" /> from a meeting to the committee agenda item  Queue folder.
		''' </summary>
		''' <param name="provider">The provider used to move the selected agendaItem to another meeting.</param>
		''' <param name="agendaItemId">Represents the agenda item being moved.</param>
		''' <remarks></remarks>
		Public Shared Sub MoveToQueue(ByVal provider As Provider, ByVal agendaItemId As Integer)

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			provider.AgendaItem.MoveToQueue(agendaItemId)

		End Sub

		''' <summary>
		''' Returns the supplied AgendaItem from Queue folder to the Draft folder (of the committee).
		''' </summary>
		''' <param name="provider">The provider used to return the agendaitem to the draft folder.</param>
		''' <param name="agendaItemId">Represents the ID of agendaitem.</param>
		''' <remarks></remarks>
		Public Shared Sub ReturnToDraftFolder(ByVal provider As Provider, ByVal agendaItemId As Integer)

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			provider.AgendaItem.ReturnToDraftFolder(agendaItemId)

		End Sub

		''' <summary>
		''' Returns the selected <see cref="AgendaItem" /> from a committee <see cref="AgendaMeeting" /> to the <see cref="AgendaMeeting" /> queue folder.
		''' </summary>
		''' <param name="agendaItemId">Represents the ID of agendaitem</param>
		''' <remarks></remarks>
		Public Shared Sub ReturnToQueue(ByVal provider As Provider, ByVal agendaItemId As Integer)

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			provider.AgendaItem.ReturnToQueue(agendaItemId)

		End Sub

		''' <summary>
		''' Switches the Sorting column for the two given AgendaItemIds.
		''' </summary>
		''' <param name="provider">The provider used to switch the sorting columns.</param>
		''' <param name="agendaItemId1"></param>
		''' <param name="agendaItemId2"></param>
		''' <remarks></remarks>
		Public Shared Sub SwitchSorting(ByVal provider As Provider, ByVal agendaItemId1 As Integer, ByVal agendaItemId2 As Integer)

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			provider.AgendaItem.SwitchSorting(agendaItemId1, agendaItemId2)

		End Sub

		''' <summary>
		''' Saves the Sorting value to the column for a given AgendaItemid.
		''' </summary>
		''' <param name="provider">The provider used to save the sorting value.</param>
		''' <param name="agendaItemId"></param>
		''' <param name="sorting"></param>
		''' <remarks></remarks>
		Public Shared Sub SaveSorting(ByVal provider As Provider, ByVal agendaItemId As Integer, ByVal sorting As Integer)

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			provider.AgendaItem.SaveSorting(agendaItemId, sorting)

		End Sub

		''' <summary>
		''' Save the sorting value for all AgendaItems of an Agenda, given a list of AgendaItems.
		''' </summary>
		''' <param name="provider">The provider used to save the sorting value.</param>
		''' <param name="agendaItemsList"></param>
		''' <remarks></remarks>
		Public Shared Sub SaveSorting(ByVal provider As Provider, ByVal agendaItemsList As GartaNiaObjectList(Of AgendaItem))

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			provider.AgendaItem.SaveSorting(agendaItemsList)

		End Sub


		''' <summary>
		''' Loads holding agenda items created by agendaItem within a meeting ordered by creation date
		''' </summary>
		''' <param name="provider">prodiver</param>
		''' <param name="meetingId">id of the given meeting</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function LoadOriginatedInCase(ByVal provider As Provider, ByVal meetingId As Integer) As GartaNiaObjectList(Of AgendaItem)

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return provider.AgendaItem.LoadOriginatedInCase(meetingId)

		End Function

		''' <summary>
		''' Ankny sager kun for den ene beslutnings punktet til den originale beslutning (type 2 items, dem til afstemming)
		''' </summary>
		''' <param name="provider"></param>
		''' <param name="agendaItemId">Id on the item moved - parent id</param>
		''' <remarks></remarks>
		Public Shared Sub JournalizeDecision(ByVal provider As Provider, ByVal agendaItemId As Integer)

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			provider.AgendaItem.JournalizeDecision(agendaItemId)

		End Sub

		''' <summary>
		''' Validation that checks if the item can be returned to the meetings queue. This depends on meetings status and item type
		''' </summary>
		''' <param name="meetingStatus">Status on the meeting</param>
		Public Function CanReturnToQueue(meetingStatus As AgendaMeetingStatus) As Boolean
			' Relies on the numeric order of AgendaMeetingStatus. A Point may return from Draft
			' onward, a Decision only from Closed onward, and an OtherSubject from
			' ReadyForApproval onward. Reordering the enum changes these results.
			If Me.AgendaItemType = Enums.AgendaItemType.Point Then
				Return meetingStatus >= AgendaMeetingStatus.Draft
			ElseIf Me.AgendaItemType = Enums.AgendaItemType.Decision Then
				Return meetingStatus >= AgendaMeetingStatus.Closed
			ElseIf Me.AgendaItemType = Enums.AgendaItemType.OtherSubject Then
				Return meetingStatus >= AgendaMeetingStatus.ReadyForApproval
			End If

			' Any other item type can never be returned to the queue.
			Return False
		End Function

#End Region


	End Class
End Namespace
