' Carries a signing-portal status code and an optional protocol message, and converts both to and
' from XML attributes. ToXml writes the code as its integer value and adds the message only when
' it has text. FromXmlString parses a string, takes the first child element under the root object
' element and hands it to FromXml, which reads the same two attributes back.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Signing

Namespace Model.Signing

	''' <summary>
	''' Info about the signing portal's envelope and signature
	''' </summary>
	Public Class PortalStatus

		Inherits GartaNiaObject

#Region " Properties "

		Private _Code As SigningPortalStatus
		Private _Message As String

		Public Property Code() As SigningPortalStatus
			Get
				Return _Code
			End Get
			Set(ByVal value As SigningPortalStatus)
				_Code = value
			End Set
		End Property

		''' <summary>
		''' Protocol message of the signing portal
		''' </summary>
		Public Property Message() As String
			Get
				Return _Message
			End Get
			Set(ByVal Value As String)
				_Message = Value
			End Set
		End Property

#End Region

		Public Sub New()
			' Passes Nothing to the base constructor, which lets FromXml build an instance with no
			' arguments.
			MyBase.New(Nothing)
		End Sub

		Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

			Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

			' The enum is stored as its integer, and FromXml casts it back with CType, so
			' renumbering SigningPortalStatus members changes how saved XML is read.
			SetAttribute(currentElement, "code", CInt(Code))

			If Not String.IsNullOrEmpty(Message) Then
				SetAttribute(currentElement, "message", Message)
			End If

			Return currentElement

		End Function

		''' <summary>
		''' Returns an initialized PortalStatus instance from the provided xml string
		''' </summary>
		Public Shared Function FromXmlString(ByVal xmlString As String) As PortalStatus

			If String.IsNullOrEmpty(xmlString) Then
				Return Nothing
			End If

			Dim xmlDocument As New Xml.XmlDocument()
			' Clearing the resolver keeps LoadXml from fetching external DTDs or entities that the
			' input refers to.
			xmlDocument.XmlResolver = Nothing
			xmlDocument.LoadXml(xmlString)
			' Only the first child of the root object element is read; if there is none, TryCast
			' yields Nothing and FromXml receives no element.
			Return FromXml(TryCast(xmlDocument.SelectSingleNode("/object/*"), System.Xml.XmlElement))

		End Function

		Public Shared Function FromXml(ByVal currentElement As System.Xml.XmlElement) As PortalStatus

			Dim instance As New PortalStatus()

			With instance

				' An absent message attribute leaves Message at Nothing, matching ToXml, which
				' omits the attribute when the message is empty.
				If Not currentElement.Attributes("message") Is Nothing Then
					.Message = SerializableObject.GetString(currentElement, "message")
				End If

				.Code = CType(SerializableObject.GetInteger(currentElement, "code"), SigningPortalStatus)

			End With

			Return instance

		End Function

	End Class

End Namespace
