''' <summary>
''' Typed file group, stored under an element named after this class.
''' </summary>
Public Class OpenXmlFileProperties
	Inherits OpenXmlPropertiesBase

	Public Sub New()

	End Sub

End Class
