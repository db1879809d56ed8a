''' <summary>
''' Typed contact group, stored under an element named after this class.
''' </summary>
Public Class OpenXmlContactProperties
	Inherits OpenXmlPropertiesBase

	Public Sub New()

	End Sub

End Class
