' Stores two on/off switches, one for the phrase library and one for signing, and converts them to
' and from XML. Instances come from Create, from the stored Xml string via UnPackXml, or from a
' local file through LoadSettingsFromFile. The file holds an outer envelope whose xml attribute
' contains the inner preferences XML, which the instance UnPackXml then parses. File loading falls
' back to a default instance instead of failing.
Imports System.IO
Imports System.ServiceModel.Channels
Imports GartaNia.Fundamentals.Model.Providers.Offline
Imports Newtonsoft.Json
Imports System.Xml

Namespace Model.Preferences
	Public Class HiddenClientPreferences
		Inherits UserPreferences

		''' <summary>
		''' UserId is taken from the provider's current user when both exist; otherwise it keeps the
		''' base value.
		''' </summary>
		Friend Sub New(provider As Provider)
			MyBase.New(provider)
			Type = UserPreferencesEnum.HiddenClientPreferences
			If Not provider Is Nothing AndAlso Not provider.CurrentUser Is Nothing Then Me.UserId = provider.CurrentUser.UserId
		End Sub

		Public Shared Function Create(provider As Provider) As HiddenClientPreferences
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return New HiddenClientPreferences(provider) With {
				.IsPhraseLibraryEnabled = False,
				.IsSigningEnabled = False
			}
		End Function

#Region " Properties "
		Public Property IsPhraseLibraryEnabled As Boolean
		Public Property IsSigningEnabled As Boolean

#End Region


		Public Overrides Sub PackXml()
			Dim xmlDoc = New XmlDocument
			Dim objectNode As XmlElement = xmlDoc.CreateElement("object")
			Dim preferencesNode As XmlElement = objectNode.OwnerDocument.CreateElement(Me.GetType.Name)
			objectNode.AppendChild(preferencesNode)
			xmlDoc.AppendChild(objectNode)

			SetAttribute(preferencesNode, "isPhraseLibraryEnabled", IsPhraseLibraryEnabled)
			SetAttribute(preferencesNode, "isSigningEnabled", IsSigningEnabled)

			Me.Xml = xmlDoc.OuterXml
		End Sub

		Public Overrides Sub UnPackXml()
			Dim xmlDoc = New XmlDocument
			xmlDoc.LoadXml(Me.Xml)
			Dim objectNode = TryCast(xmlDoc.SelectSingleNode("object"), XmlElement)
			Dim preferencesNode As XmlElement
			If objectNode Is Nothing OrElse Not objectNode.HasChildNodes OrElse objectNode.ChildNodes.Count <= 0 Then
				preferencesNode = TryCast(xmlDoc.SelectSingleNode("/*"), XmlElement)
			Else
				preferencesNode = TryCast(objectNode.ChildNodes(0), XmlElement)
			End If
			If Not preferencesNode Is Nothing Then
				Me.IsPhraseLibraryEnabled = SerializableObject.GetBoolean(preferencesNode, "isPhraseLibraryEnabled")
				' isSigningEnabled is optional, and when it is absent the property keeps its
				' current value. isPhraseLibraryEnabled is read unconditionally.
				If preferencesNode.HasAttribute("isSigningEnabled") Then
					Me.IsSigningEnabled = SerializableObject.GetBoolean(preferencesNode, "isSigningEnabled")
				End If
			End If
		End Sub

		''' <summary>
		''' Two-stage read: the outer element's xml attribute is stored in Xml and then parsed by
		''' the instance UnPackXml. If no element is found, the new instance is returned with both
		''' flags at their Boolean default of False. Malformed input makes LoadXml throw.
		''' </summary>
		Public Shared Overloads Function UnPackXml(provider As Provider, xml As String) As HiddenClientPreferences
			Dim preferences = New HiddenClientPreferences(provider)

			Dim xmlDoc = New XmlDocument()

			xmlDoc.LoadXml(xml)

			Dim objectElement As XmlElement
			Dim o = TryCast(xmlDoc.SelectSingleNode("object"), XmlElement)
			If (o Is Nothing OrElse Not o.HasChildNodes OrElse o.ChildNodes.Count <= 0) Then
				objectElement = TryCast(xmlDoc.SelectSingleNode("/*"), XmlElement)
			Else
				objectElement = TryCast(o.ChildNodes(0), XmlElement)
			End If

			If (objectElement IsNot Nothing) Then
				preferences.Xml = SerializableObject.GetString(objectElement, "xml")
				preferences.UnPackXml()
			End If

			Return preferences
		End Function

		Private Shared Function LoadFromFile(provider As Provider, path As String) As HiddenClientPreferences
			Dim preferences = New HiddenClientPreferences(provider)
			' A missing file, or any exception while parsing it, yields the fresh instance built
			' above, because the assignment from UnPackXml never happens.
			If System.IO.File.Exists(path) Then
				Dim xml = System.IO.File.ReadAllText(path)
				Try
					preferences = UnPackXml(provider, xml)
				Catch ex As Exception

				End Try
			End If

			Return preferences
		End Function
		''' <summary>
		''' The optional instanceFolderName, empty by default, is passed straight to
		''' OfflineStorage.HiddenClientPreferencesPath to pick the file.
		''' </summary>
		Public Shared Function LoadSettingsFromFile(provider As Provider, Optional instanceFolderName As String = "") As HiddenClientPreferences
			Return LoadFromFile(provider, OfflineStorage.HiddenClientPreferencesPath(instanceFolderName))
		End Function
	End Class
End Namespace
