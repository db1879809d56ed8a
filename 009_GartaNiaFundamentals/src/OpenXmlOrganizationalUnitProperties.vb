''' <summary>
''' Typed organizational-unit group, stored under an element named after this class.
''' </summary>
Public Class OpenXmlOrganizationalUnitProperties
	Inherits OpenXmlPropertiesBase

	Public Sub New()

	End Sub
End Class
