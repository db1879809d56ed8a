''' <summary>
''' Typed document group, stored under an element named after this class.
''' </summary>
Public Class OpenXmlDocumentProperties
	Inherits OpenXmlPropertiesBase

	Public Sub New()

	End Sub
End Class
