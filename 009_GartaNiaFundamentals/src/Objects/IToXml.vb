Namespace Objects
''' <summary>
''' Interface for objects which can be written to XML.
''' </summary>
Public Interface IToXml
	''' <summary>
	''' LabelHashTable.ToXml returns the element it created under parentElement.
	''' </summary>
	Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

	Function ToUserFriendlyXml(parentElement As System.Xml.XmlElement, version As String) As System.Xml.XmlElement
End Interface
End Namespace
