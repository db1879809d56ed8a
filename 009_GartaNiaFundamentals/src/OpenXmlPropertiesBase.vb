Imports System.Xml
Imports GartaNia.Fundamentals.Model

''' <summary>
''' Holds standard and custom property names and values as four string arrays. Each array is
''' saved as its own named array in the XML.
''' </summary>
Public Class OpenXmlPropertiesBase
	Inherits GartaNiaObject

	Public Property CustomPropertyNames() As String()
	Public Property CustomPropertyValues() As String()
	Public Property StandardPropertyNames() As String()
	Public Property StandardPropertyValues() As String()


	Public Sub New()
		MyBase.New(Nothing)
	End Sub

	Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
		Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
		SaveArrayToXml(currentElement, "CustomPropertyNames", Me.CustomPropertyNames)
		SaveArrayToXml(currentElement, "CustomPropertyValues", Me.CustomPropertyValues)
		SaveArrayToXml(currentElement, "StandardPropertyNames", Me.StandardPropertyNames)
		SaveArrayToXml(currentElement, "StandardPropertyValues", Me.StandardPropertyValues)
		Return currentElement
	End Function

	''' <summary>
	''' Shadows the instance FromXml with a factory that returns a new object of the group type T
	''' rather than filling an existing one.
	''' </summary>
	Public Shared Shadows Function FromXml(Of T As {OpenXmlPropertiesBase, New})(ByVal currentElement As XmlElement) As T
		Return New T With {
			.CustomPropertyNames = GetStringArrayFromXml(currentElement, "CustomPropertyNames"),
			.CustomPropertyValues = GetStringArrayFromXml(currentElement, "CustomPropertyValues"),
			.StandardPropertyNames = GetStringArrayFromXml(currentElement, "StandardPropertyNames"),
			.StandardPropertyValues = GetStringArrayFromXml(currentElement, "StandardPropertyValues")
		}
	End Function

	''' <summary>
	''' Reads the group from the first direct child element whose qualified name equals name
	''' exactly, out of the element named after T that ToXml(parentElement, name) writes inside it.
	''' Text and comment nodes are skipped, and Nothing means there is no such child.
	''' </summary>
	Public Shared Shadows Function FromXml(Of T As {OpenXmlPropertiesBase, New})(ByVal parentElement As XmlElement, name As String) As T
		If (parentElement.HasChildNodes) Then
			For Each child As XmlNode In parentElement.ChildNodes
				If child.Name = name Then
					Dim currentElement As XmlElement = TryCast(child, XmlElement)
					If Not currentElement Is Nothing Then
						Return FromXml(Of T)(currentElement(GetType(T).Name))
					End If
				End If
			Next
		End If
		Return Nothing
	End Function

	Public Overrides Sub Reload()

	End Sub
End Class
