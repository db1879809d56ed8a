' Holds one entry of a document's status history: the document, the status ids, who made the
' change and when. Rows are only loaded, by document id, and exported or imported as XML. Changed
' keeps the time in UTC. Changed_LocalTime is a converting view over the same value, not a
' separate field.
Imports GartaNia.Fundamentals.XmlUtil

Namespace Model
	Public Class DocumentStatusTracking
		Inherits GartaNiaObject

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Unlike most Create methods in this model, a Nothing provider is not rejected here.
		''' </summary>
		Public Shared Function Create(provider As Provider) As DocumentStatusTracking
			Return New DocumentStatusTracking(provider)
		End Function

		Public Property DocumentId As Integer
		Public Property StatusId As Integer
		Public Property NativeStatusId As Integer
		Public Property ChangedById As Integer
		Public Property ChangedBy_Name As String

		Public Property Changed As Date
		''' <summary>
		''' Reading calls ToLocalTime and writing calls ToUniversalTime, so setting this and reading
		''' it back returns the same local time while Changed holds UTC. Under the .NET rules, a
		''' Date of Unspecified kind is treated as local when set and as UTC when read.
		''' </summary>
		Public Property Changed_LocalTime As Date
			Get
				Return Changed.ToLocalTime
			End Get
			Set(value As Date)
				Changed = value.ToUniversalTime
			End Set
		End Property

		Public Overrides Sub Reload()

		End Sub

		Public Shared Function LoadByDocumentId(provider As Provider, documentId As Integer) As GartaNiaObjectList(Of DocumentStatusTracking)
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			Return provider.DocumentStatusTracking.LoadByDocumentId(documentId)
		End Function

		Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
			Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

			SetAttribute(currentElement, "documentId", DocumentId)
			SetAttribute(currentElement, "statusId", StatusId)
			SetAttribute(currentElement, "nativeStatusId", NativeStatusId)
			SetAttribute(currentElement, "changedById", ChangedById)
			SetAttribute(currentElement, "changedBy_Name", ChangedBy_Name)
			' The UTC value is written, not the local view, and FromXml restores it into Changed
			' the same way.
			SetAttribute(currentElement, "changed", Changed)

			Return currentElement
		End Function

		Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DocumentStatusTracking
			If currentElement.Name <> GetType(DocumentStatusTracking).Name Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DocumentStatusTracking).Name, currentElement.Name))
			End If

			Return New DocumentStatusTracking(provider) With {
				.DocumentId = GetInteger(currentElement, "documentId"),
				.StatusId = GetInteger(currentElement, "statusId"),
				.NativeStatusId = GetInteger(currentElement, "nativeStatusId"),
				.ChangedById = GetInteger(currentElement, "changedById"),
				.ChangedBy_Name = GetString(currentElement, "changedBy_Name"),
				.Changed = GetDate(currentElement, "changed")
			}
		End Function

	End Class
End Namespace
