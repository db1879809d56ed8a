' Models one document status property (id, name and a uniqueness flag), handing persistence to
' provider.DocumentStatusProperty and adding XML round-tripping. There are two XML shapes. The
' override of ToXml builds on the base element and pairs with the FromXml that checks the tag
' against the type name. The named overload writes a child element under a caller-chosen name and
' pairs with the FromXml that searches a parent's children for that name. Other model classes use
' the named pair to nest a property inside their own XML.
Imports GartaNia.Fundamentals.XmlUtil

Namespace Model
	Public Class DocumentStatusProperty
		Inherits GartaNiaObject

		Public Property DocumentStatusPropertyId As Integer
		''' <summary>
		''' Length limit for DocumentStatusPropertyName; no code in this class checks it.
		''' </summary>
		Public Const DocumentStatusPropertyNameMaxLength As Integer = 100
		Public Property DocumentStatusPropertyName As String
		Public Property IsUniqueProperty As Boolean

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public Shared Function Create(provider As Provider) As DocumentStatusProperty
			Return New DocumentStatusProperty(provider)
		End Function

		Public Sub Save()
			' Goes through the Provider held by the base object, so an instance built with a
			' Nothing provider cannot be saved.
			Provider.DocumentStatusProperty.Save(Me)
		End Sub

		Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of DocumentStatusProperty)
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			Return provider.DocumentStatusProperty.LoadAll()
		End Function

		Public Shared Function LoadById(provider As Provider, documentStatusPropertyId As Enums.DocumentStatusProperty) As DocumentStatusProperty
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
			' The enum value is range-checked as a number before the cast, so a zero or negative
			' member throws instead of reaching the provider.
			If documentStatusPropertyId <= 0 Then Throw New ArgumentOutOfRangeException(NameOf(documentStatusPropertyId), documentStatusPropertyId, "The parameter have a value above 0")

			Return provider.DocumentStatusProperty.LoadById(CInt(documentStatusPropertyId))
		End Function

		Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
			Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

			SetAttribute(currentElement, "documentStatusPropertyId", DocumentStatusPropertyId)
			SetAttribute(currentElement, "documentStatusPropertyName", DocumentStatusPropertyName)
			SetAttribute(currentElement, "isUniqueProperty", IsUniqueProperty)

			Return currentElement
		End Function

		''' <summary>
		''' Builds the element straight from the owner document instead of through MyBase.ToXml, so
		''' it carries only these three attributes. The FromXml overload that takes a name reads
		''' that shape back.
		''' </summary>
		Public Overloads Sub ToXml(parentElement As System.Xml.XmlElement, name As String)
			Dim currentElement As System.Xml.XmlElement

			currentElement = parentElement.OwnerDocument.CreateElement(name)

			SetAttribute(currentElement, "documentStatusPropertyId", DocumentStatusPropertyId)
			SetAttribute(currentElement, "documentStatusPropertyName", DocumentStatusPropertyName)
			SetAttribute(currentElement, "isUniqueProperty", IsUniqueProperty)

			parentElement.AppendChild(currentElement)
		End Sub

		Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DocumentStatusProperty
			' Only an element whose tag is exactly the type name, "DocumentStatusProperty", is
			' accepted. Named child elements written by the other ToXml overload fail this check.
			If currentElement.Name <> GetType(DocumentStatusProperty).Name Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DocumentStatusProperty).Name, currentElement.Name))
			End If

			Dim documentStatusProperty As New DocumentStatusProperty(provider) With {
				.DocumentStatusPropertyId = GetInteger(currentElement, "documentStatusPropertyId"),
				.DocumentStatusPropertyName = GetString(currentElement, "documentStatusPropertyName"),
				.IsUniqueProperty = GetBoolean(currentElement, "isUniqueProperty")
			}

			Return documentStatusProperty
		End Function

		''' <summary>
		''' Walks the direct children of parentElement, skipping text and comment nodes, and builds
		''' an object from the first element named name. Any later elements with the same name are
		''' ignored.
		''' </summary>
		Public Shared Function FromXml(provider As Provider, parentElement As System.Xml.XmlElement, name As String) As DocumentStatusProperty
			If parentElement.HasChildNodes Then
				For Each currentNode As Xml.XmlNode In parentElement.ChildNodes
					If TypeOf currentNode Is System.Xml.XmlElement Then
						If currentNode.Name = name Then
							Dim currentElement As System.Xml.XmlElement

							currentElement = TryCast(currentNode, System.Xml.XmlElement)

							Dim documentStatusProperty As New DocumentStatusProperty(provider) With {
								.DocumentStatusPropertyId = GetInteger(currentElement, "documentStatusPropertyId"),
								.DocumentStatusPropertyName = GetString(currentElement, "documentStatusPropertyName"),
								.IsUniqueProperty = GetBoolean(currentElement, "isUniqueProperty")
							}

							Return documentStatusProperty

						End If
					End If
				Next
			End If

			' Reached when the parent has no children or no child element matches, so callers must
			' handle Nothing.
			Return Nothing
		End Function


		Public Overrides Sub Reload()

		End Sub

	End Class
End Namespace
