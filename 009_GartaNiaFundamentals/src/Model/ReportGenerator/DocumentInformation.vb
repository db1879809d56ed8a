' Holds one document's field names, their matching values and an image path, and converts lists of
' these to and from an XML string. ListToXml writes a DocumentInformationList root with one
' DocumentInformation element per item. Each item holds name and value child lists in array order,
' followed by ImagePath, and XmlToList reads the same shape back. Names and values pair up by
' position only.
Imports System.Xml

Namespace Model.ReportGenerator
	Public Class DocumentInformation

		Public Sub New()

		End Sub

		Public Property DocumentFieldNames() As String()

		Public Property DocumentFieldValues() As String()

		Public Property ImagePath() As String

		''' <summary>
		''' The root element is never appended to the document, so the result is just the element's
		''' markup with no declaration. An empty list yields an empty root element. Both arrays must
		''' be non-Nothing, and InnerText escapes markup characters.
		''' </summary>
		Public Shared Function ListToXml(list As List(Of DocumentInformation)) As String
			Dim xmlDoc As XmlDocument = New XmlDocument()

			Dim rootElement As XmlElement = xmlDoc.CreateElement("DocumentInformationList")
			For Each documentInfo As DocumentInformation In list
				Dim infoElement As XmlElement = xmlDoc.CreateElement("DocumentInformation")

				Dim fieldNamesElement As XmlElement = xmlDoc.CreateElement("DocumentFieldNames")
				infoElement.AppendChild(fieldNamesElement)
				For Each fieldName As String In documentInfo.DocumentFieldNames
					Dim fieldNameElement As XmlElement = xmlDoc.CreateElement("DocumentFieldName")
					fieldNameElement.InnerText = fieldName
					fieldNamesElement.AppendChild(fieldNameElement)
				Next

				Dim fieldValuesElement As XmlElement = xmlDoc.CreateElement("DocumentFieldValues")
				infoElement.AppendChild(fieldValuesElement)
				For Each fieldValue As String In documentInfo.DocumentFieldValues
					Dim fieldValueElement As XmlElement = xmlDoc.CreateElement("DocumentFieldValue")
					fieldValueElement.InnerText = fieldValue
					fieldValuesElement.AppendChild(fieldValueElement)
				Next

				Dim imagePathElement As XmlElement = xmlDoc.CreateElement("ImagePath")
				imagePathElement.InnerText = documentInfo.ImagePath
				infoElement.AppendChild(imagePathElement)

				rootElement.AppendChild(infoElement)
			Next

			Return rootElement.OuterXml
		End Function

		Public Shared Function XmlToList(xml As String) As List(Of DocumentInformation)
			Dim infoList As List(Of DocumentInformation) = New List(Of DocumentInformation)()
			Dim xmlDoc As XmlDocument = New XmlDocument()
			' With no resolver, LoadXml does not fetch external DTDs or entities.
			xmlDoc.XmlResolver = Nothing
			xmlDoc.LoadXml(xml)

			' The relative path selects only direct DocumentInformation children of whatever the
			' root is; the root's name is not checked.
			Dim nodeList = xmlDoc.DocumentElement.SelectNodes("DocumentInformation")
			If (nodeList IsNot Nothing) Then
				For Each infoElement As XmlElement In nodeList
					Dim documentInfo As DocumentInformation = New DocumentInformation()
					Dim fieldNameList As List(Of String) = New List(Of String)()
					Dim fieldValueList As List(Of String) = New List(Of String)()

					Dim fieldNameNodeList = infoElement.SelectNodes("DocumentFieldNames/DocumentFieldName")
					For Each fieldNameElement As XmlElement In fieldNameNodeList
						fieldNameList.Add(fieldNameElement.InnerText)
					Next
					Dim fieldValueNodeList = infoElement.SelectNodes("DocumentFieldValues/DocumentFieldValue")
					For Each fieldValueElement As XmlElement In fieldValueNodeList
						fieldValueList.Add(fieldValueElement.InnerText)
					Next

					' Each item needs an ImagePath child. Without one, SelectSingleNode returns
					' Nothing and reading InnerText throws.
					Dim imagePathText As String = infoElement.SelectSingleNode("ImagePath").InnerText
					documentInfo.DocumentFieldNames = fieldNameList.ToArray()
					documentInfo.DocumentFieldValues = fieldValueList.ToArray()
					documentInfo.ImagePath = imagePathText
					infoList.Add(documentInfo)
				Next
			End If
			Return infoList
		End Function

	End Class

End Namespace
