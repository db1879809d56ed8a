Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Agenda
	''' <summary>
	''' A document generated for a meeting, with an agenda type, a locked status and optionally the
	''' Document itself. The static members hand loading, saving, deleting and PDF creation to
	''' provider.AgendaGeneratedDocument.
	''' </summary>
	Public Class AgendaGeneratedDocument
		Inherits GartaNiaObject

#Region "Fields"
		' meeting id used in this object. the meetings Id value
		Private _AgendaGeneratedDocument As Integer
		Private _DocumentId As Integer
		Private _MeetingId As Integer
		Private _CommitteeId As Integer
		Private _AgendaDocumentType As Enums.AgendaItemType
		Private _LockedStatus As Enums.AgendaLockedType
		Private _Document As Document
		Private _IsProforma As Boolean

#End Region

#Region "Constructors and Factory Methods"

		''' <summary>
		''' Initializes a new instance of the <see cref="AgendaGeneratedDocument" /> class.
		''' </summary>
		''' <param name="provider">The provider used to load referenced objects.</param>
		''' <remarks></remarks>
		Friend Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Creates a new instance of the <see cref="AgendaGeneratedDocument" /> class.
		''' </summary>
		''' <param name="provider">The provider used to load referenced objects.</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function Create(ByVal provider As Provider) As AgendaGeneratedDocument

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return New AgendaGeneratedDocument(provider)

		End Function
#End Region

#Region "Properties"

		''' 	<summary>
		''' 		Gets or sets the unique identifier.
		'''     </summary>
		''' <value>The unique identifier.</value>
		''' <remarks></remarks>
		Public Property AgendaGeneratedDocumentId() As Integer
			Get
				Return _AgendaGeneratedDocument
			End Get
			Set(ByVal value As Integer)
				_AgendaGeneratedDocument = value
			End Set
		End Property

		Public Property DocumentId() As Integer
			Get
				Return _DocumentId
			End Get
			Set(ByVal value As Integer)
				_DocumentId = value
			End Set
		End Property

		Public Property MeetingId() As Integer
			Get
				Return _MeetingId
			End Get
			Set(ByVal value As Integer)
				_MeetingId = value
			End Set
		End Property

		Public Property CommitteeId() As Integer
			Get
				Return _CommitteeId
			End Get
			Set(ByVal value As Integer)
				_CommitteeId = value
			End Set
		End Property

		Public Property AgendaDocumentType() As Enums.AgendaItemType
			Get
				Return _AgendaDocumentType
			End Get
			Set(ByVal value As Enums.AgendaItemType)
				_AgendaDocumentType = value
			End Set
		End Property

		Public Property LockedStatus() As Enums.AgendaLockedType
			Get
				Return _LockedStatus
			End Get
			Set(ByVal value As Enums.AgendaLockedType)
				_LockedStatus = value
			End Set
		End Property

		Public Property Document() As Document
			Get
				Return _Document
			End Get
			Set
				_Document = value
			End Set
		End Property

		Public ReadOnly Property Title() As String
			Get
				' Title is empty, never Nothing, when no Document is attached.
				If Document Is Nothing = False Then
					Return Document.Title
				Else
					Return String.Empty
				End If
			End Get
		End Property

		Public ReadOnly Property Image() As System.Drawing.Bitmap
			Get
				Return Nothing
			End Get
		End Property

		'OBS: this property is not persisted and is not illegible for changes
		Public Property IsProforma() As Boolean
			Get
				Return _IsProforma
			End Get
			Set(ByVal value As Boolean)
				_IsProforma = value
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

			SetAttribute(currentElement, "agendaGeneratedDocumentId", AgendaGeneratedDocumentId)
			SetAttribute(currentElement, "documentId", DocumentId)
			SetAttribute(currentElement, "meetingId", MeetingId)
			SetAttribute(currentElement, "committeeId", CommitteeId)
			SetAttribute(currentElement, "agendaDocumentType", AgendaDocumentType)
			SetAttribute(currentElement, "lockedStatus", LockedStatus)

			' The Document is written as a child element named "document" only when set. FromXml
			' restores it only when that child exists.
			If Me.Document IsNot Nothing Then Me.Document.ToXml(currentElement, "document")

			' Though marked as not persisted, the value is carried through the XML.
			SetAttribute(currentElement, "isProforma", IsProforma)

			Return currentElement

		End Function

		''' <summary>
		''' Converts an XML element to a <see cref="AgendaGeneratedDocument" /> object.
		''' </summary>
		''' <param name="provider">Represents the provider to be used by the new object.</param>
		''' <param name="currentElement">The current element to be converted to a new <see cref="AgendaGeneratedDocument" /> object.</param>
		''' <returns>An AgendaGeneratedDocument object generated from data of the current element.</returns>
		''' <remarks></remarks>
		Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As AgendaGeneratedDocument

			' Tag names are compared case-insensitively, so "agendageneratedDocument" also
			' matches.
			If currentElement.Name.ToLower <> GetType(AgendaGeneratedDocument).Name.ToLower Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(AgendaGeneratedDocument).Name, currentElement.Name))
			End If

			Dim obj As New AgendaGeneratedDocument(provider)
			With obj
				.AgendaGeneratedDocumentId = SerializableObject.GetInteger(currentElement, "agendaGeneratedDocumentId")
				.DocumentId = SerializableObject.GetInteger(currentElement, "documentId")
				.MeetingId = SerializableObject.GetInteger(currentElement, "meetingId")
				.CommitteeId = SerializableObject.GetInteger(currentElement, "committeeId")
				' The stored integer is converted to the enum without a range check; any number in
				' the XML is accepted.
				.AgendaDocumentType = SerializableObject.GetInteger(currentElement, "agendaDocumentType")
				.LockedStatus = SerializableObject.GetInteger(currentElement, "lockedStatus")

				If currentElement("document") IsNot Nothing Then .Document = Document.FromXml(provider, currentElement, "document")

				' Optional attribute; XML without it leaves IsProforma False.
				If currentElement.Attributes("isProforma") IsNot Nothing Then .IsProforma = SerializableObject.GetBoolean(currentElement, "isProforma")

			End With

			Return obj

		End Function

#End Region

#Region "Methods Load/Save/Delete"

		''' <summary>
		''' The save function for the AgendaGeneratedDocuments class
		''' </summary>
		''' <param name="provider"></param>
		''' <param name="agendaDocument"></param>
		''' <returns>the generated ID</returns>
		''' <remarks></remarks>
		Public Shared Function Save(ByVal provider As Provider, ByVal agendaDocument As AgendaGeneratedDocument) As Integer
			' Several methods here throw ArgumentException, not ArgumentNullException, for a
			' missing provider. Catching ArgumentException covers both, since
			' ArgumentNullException derives from it.
			If provider Is Nothing Then
				Throw New ArgumentException("provider is nothing")
			End If
			Return provider.AgendaGeneratedDocument.Save(agendaDocument)
		End Function

		''' <summary>
		''' Deletes the generated documents of the given <paramref name="agendaType" /> for the <paramref name="meetingId" />.
		''' </summary>
		''' <param name="provider">The provider used to delete the documents.</param>
		''' <param name="meetingId">Id of the meeting that the documents belong to.</param>
		''' <param name="agendaType">The type of the generated documents.</param>
		''' <remarks></remarks>
		Public Shared Sub DeleteEntirelyByMeetingId(ByVal provider As Provider, ByVal meetingId As Integer, ByVal agendaType As Enums.AgendaItemType)
			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			provider.AgendaGeneratedDocument.DeleteEntirelyByMeetingId(meetingId, agendaType)
		End Sub


		''' <summary>
		''' Deletes the <paramref name="agendaGeneratedDocumentId" /> and its child nodes including files.
		''' </summary>
		''' <param name="provider">The provider used to delete the entire tree structure.</param>
		''' <param name="agendaGeneratedDocumentId">The node id of the parent.</param>
		''' <remarks></remarks>
		Public Shared Sub DeleteEntirely(ByVal provider As Provider, ByVal agendaGeneratedDocumentId As Integer)

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			provider.AgendaGeneratedDocument.DeleteEntirely(agendaGeneratedDocumentId)

		End Sub

		''' <summary>
		''' Delete the <paramref name="agendaGeneratedDocumentId" />
		''' </summary>
		''' <param name="provider">Provider</param>
		''' <param name="agendaGeneratedDocumentId">id of the agendaGeneratedDocument</param>
		Public Shared Sub Delete(ByVal provider As Provider, ByVal agendaGeneratedDocumentId As Integer)
			If provider Is Nothing Then Throw New ArgumentException("provider is nothing")

			provider.AgendaGeneratedDocument.Delete(agendaGeneratedDocumentId)
		End Sub

		''' <summary>
		''' Loads agendaGeneratedDocument based on <paramref name="agendaGeneratedDocumentId" />
		''' </summary>
		''' <param name="Provider"></param>
		''' <param name="agendaGeneratedDocumentId">Id of the AgendaGeneratedDocument to load</param>
		''' <returns>AgendaGeneratedDocument</returns>
		Public Shared Function LoadById(ByVal provider As Provider, ByVal agendaGeneratedDocumentId As Integer) As AgendaGeneratedDocument
			If provider Is Nothing Then Throw New ArgumentException("provider is nothing")

			Return provider.AgendaGeneratedDocument.LoadById(agendaGeneratedDocumentId)
		End Function


		''' <summary>
		''' Loads all AgendaGeneratedDocument filtered by the <paramref name="meetingId" />
		''' </summary>
		''' <param name="Provider">Provider</param>
		''' <param name="meetingId">Id of the meeting that the AgendaGeneratedDocument belong to.</param>
		''' <returns></returns>
		Public Shared Function LoadFilteredByMeetingId(ByVal provider As Provider, ByVal meetingId As Integer) As GartaNiaObjectList(Of AgendaGeneratedDocument)
			If provider Is Nothing Then Throw New ArgumentException("provider is nothing")

			Return provider.AgendaGeneratedDocument.LoadFilteredByMeetingId(meetingId)
		End Function

		''' <summary>
		''' Loads all documents in an agenda.
		''' </summary>
		''' <param name="provider">The provider used to load the list of documents.</param>
		''' <param name="meetingId">Represents the Id of the meeting containing the documents to load.</param>
		''' <returns>The list of documents.</returns>
		''' <remarks></remarks>
		Public Shared Function LoadByMeetingId(ByVal provider As Provider, ByVal meetingId As Integer) As GartaNiaObjectList(Of AgendaGeneratedDocument)
			If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
			Return provider.AgendaGeneratedDocument.LoadByMeetingId(meetingId)
		End Function


		''' <summary>
		''' Creates the agenda document for the selected meeting
		''' </summary>
		''' <param name="provider">Provider</param>
		''' <param name="meetingId">Id of the meeting that the documents belong to.</param>
		Public Shared Sub CreateAgendaDocument(ByVal provider As Provider, ByVal meetingId As Integer, ByVal agendaType As Enums.AgendaItemType, ByVal lockedStatus As Enums.AgendaLockedType, ByVal isProforma As Boolean)
			If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
			provider.AgendaGeneratedDocument.CreateAgendaDocument(meetingId, agendaType, lockedStatus, isProforma)
		End Sub

		''' <summary>
		''' Creates corrersponding all decision paper with the decision section to go in the agenda section
		''' </summary>
		''' <param name="provider">Provider.</param>
		''' <param name="meetingId">Meeting id.</param>
		''' <remarks></remarks>
		Public Shared Function CreateAllDecisionsPdf(ByVal provider As Provider, ByVal meetingId As Integer) As String
			If provider Is Nothing Then Throw New ArgumentException("provider is nothing")

			' The provider returns a path to the created PDF. That path is returned unchanged
			' unless the provider is a web service provider with LoggedUserUsed set. In that case
			' a local copy is made and its path is returned instead.
			Dim createdPdf As String = provider.AgendaGeneratedDocument.CreateAllDecisionsPdf(meetingId)
			Dim localPath As String = String.Empty

			If TypeOf (provider) Is Providers.WebService.Provider AndAlso provider.LoggedUserUsed Then

				Dim usr As Fundamentals.Model.Users.User = provider.CurrentUser
				' With no cached CurrentUser, the user is loaded by provider.UserId. That user
				' must exist for RealHomeDirectory to be read.
				If usr Is Nothing Then usr = provider.User.LoadById(provider.UserId, False, False)
				' Each call gets a new GUID-named .pdf under the folder GartaNiaReadOnly returns
				' for the user's home directory, so repeated calls do not overwrite each other's
				' files.
				localPath = System.IO.Path.Combine(Fundamentals.Functions.IO.Path.GartaNiaReadOnly(usr.RealHomeDirectory), Guid.NewGuid.ToString + ".pdf")

				Dim local_path As String = localPath
				Dim msg As String = ""
				' Removes any file already at the target path before the content is fetched; the
				' message from DeleteFile is not checked.
				Fundamentals.Functions.File.DeleteFile(local_path, msg)

				' Fetches the content named by createdPdf into localPath; the caller receives this
				' local path, not the provider's path.
				DocumentContent.GetContent(provider, createdPdf, localPath, Nothing, Nothing)
			Else
				localPath = createdPdf
			End If

			Return localPath
		End Function

		Public Overrides Sub Reload()
		End Sub

#End Region


	End Class
End Namespace
