' Links a document status to a document status property and wraps the
' provider.DocumentStatusPropertyDocumentStatus calls that save, delete, load and check these
' links. The object carries both ends as full objects. For XML, ToXml nests each end as a named
' child element, "documentStatus" and "documentStatusProperty", and FromXml reads those children
' back by name. A missing end is skipped on write and comes back as Nothing on read, so the two
' stay symmetric. Persistence works by ids passed in, not by the instance's properties.
Imports GartaNia.Fundamentals.XmlUtil

Namespace Model
	Public Class DocumentStatusPropertyDocumentStatus
		Inherits GartaNiaObject

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public Shared Function Create(provider As Provider) As DocumentStatusPropertyDocumentStatus
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			' Both properties start as Nothing; callers assign the status and property afterwards.
			Return New DocumentStatusPropertyDocumentStatus(provider)
		End Function

		Public Overrides Sub Reload()
		End Sub

		Public Property DocumentStatus As DocumentStatus
		Public Property DocumentStatusProperty As DocumentStatusProperty

		Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
			Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

			' Each end is written with its named ToXml overload, so the child elements carry just
			' their own attributes under fixed names.
			If DocumentStatus IsNot Nothing Then DocumentStatus.ToXml(currentElement, "documentStatus")
			If DocumentStatusProperty IsNot Nothing Then DocumentStatusProperty.ToXml(currentElement, "documentStatusProperty")

			Return currentElement
		End Function

		Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DocumentStatusPropertyDocumentStatus
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			If currentElement.Name <> GetType(DocumentStatusPropertyDocumentStatus).Name Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DocumentStatusPropertyDocumentStatus).Name, currentElement.Name))
			End If

			' The named FromXml calls return Nothing when a child element is absent, so a link
			' written with a missing end reads back with that property left Nothing.
			Return New DocumentStatusPropertyDocumentStatus(provider) With {
				.DocumentStatus = Model.DocumentStatus.FromXml(provider, currentElement, "documentStatus"),
				.DocumentStatusProperty = Model.DocumentStatusProperty.FromXml(provider, currentElement, "documentStatusProperty")
			}
		End Function

		''' <summary>
		''' Although this is an instance method, it saves the link given by the two id arguments
		''' through the provider argument. The instance's DocumentStatus and DocumentStatusProperty
		''' values are not used.
		''' </summary>
		Public Sub Save(provider As Provider, documentStatusPropertyId As Integer, documentStatusId As Integer)
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			provider.DocumentStatusPropertyDocumentStatus.Save(documentStatusPropertyId, documentStatusId)
		End Sub

		Public Shared Sub Delete(provider As Provider, documentStatusPropertyId As Integer, documentStatusId As Integer)
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			provider.DocumentStatusPropertyDocumentStatus.Delete(documentStatusPropertyId, documentStatusId)
		End Sub

		Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of DocumentStatusPropertyDocumentStatus)
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			Return provider.DocumentStatusPropertyDocumentStatus.LoadAll()
		End Function

		Public Shared Function LoadByDocumentStatusPropertyId(provider As Provider, documentStatusPropertyId As Enums.DocumentStatusProperty) As GartaNiaObjectList(Of DocumentStatusPropertyDocumentStatus)
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			' The enum is handed to the provider as is; no range check is made here, unlike
			' DocumentStatusProperty.LoadById.
			Return provider.DocumentStatusPropertyDocumentStatus.LoadByDocumentStatusPropertyId(documentStatusPropertyId)
		End Function

		Public Shared Function LoadByDocumentStatus(provider As Provider, documentStatus As DocumentStatus) As GartaNiaObjectList(Of DocumentStatusPropertyDocumentStatus)
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			' A missing status yields Nothing rather than an empty list, so callers iterating the
			' result must check for Nothing.
			If documentStatus Is Nothing Then
				Return Nothing
			End If

			Return provider.DocumentStatusPropertyDocumentStatus.LoadByDocumentStatus(documentStatus)
		End Function

		Public Shared Sub SaveListByDocumentStatus(provider As Provider, documentStatusId As Integer, documentStatusPropertyDocumentStatusList As GartaNiaObjectList(Of DocumentStatusPropertyDocumentStatus))
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			' The whole list is handed to the provider together with the owning status id.
			provider.DocumentStatusPropertyDocumentStatus.SaveListByDocumentStatus(documentStatusId, documentStatusPropertyDocumentStatusList)
		End Sub

		Public Shared Function InUseByOtherDocumentStatus(provider As Provider, documentStatusPropertyId As Enums.DocumentStatusProperty, documentStatusId As Integer) As Boolean
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			' Passes both the property and the status id, so the provider can tell whether links
			' to this property exist apart from the given status.
			Return provider.DocumentStatusPropertyDocumentStatus.InUseByOtherDocumentStatus(documentStatusPropertyId, documentStatusId)
		End Function

		''' <summary>
		''' Shadows hides the base Clone only when called through this type. A GartaNiaObject
		''' reference still calls the base Clone, and DirectCast throws if that returns another
		''' type.
		''' </summary>
		Public Shadows Function Clone() As DocumentStatusPropertyDocumentStatus
			Return DirectCast(MyBase.Clone(), DocumentStatusPropertyDocumentStatus)
		End Function

	End Class
End Namespace
