' Holds a list of folder sets, each naming a watch, output, error and processed folder, and
' converts it to and from the XML string in the inherited Xml property. PackXml nests one
' recognitionFolderInfo element per set under an element named after the runtime type, inside an
' <object> wrapper. UnPackXml reads the same shape and also accepts the preferences element as the
' document root. Clone rebuilds the list, so the copy's entries can be changed without affecting
' the original.
Option Strict On
Option Explicit On
Imports System.Xml
Imports CommonEnums
Imports CommonClasses

Namespace Model.Preferences
	Public Class GenericRecognitionPreferences
		Inherits UserPreferences

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
			Type = UserPreferencesEnum.GenericRecognitionPreferences
		End Sub

#Region " Properties "

		Private _RecognitionFolders As List(Of RecognitionFoldersInfo)
		''' <summary>
		''' Created on demand, so a read never yields Nothing and callers can add entries straight
		''' away.
		''' </summary>
		Public Property RecognitionFolders As List(Of RecognitionFoldersInfo)
			Get
				If (_RecognitionFolders Is Nothing) Then _RecognitionFolders = New List(Of RecognitionFoldersInfo)
				Return _RecognitionFolders
			End Get
			Set(value As List(Of RecognitionFoldersInfo))
				_RecognitionFolders = value
			End Set
		End Property

#End Region

#Region " Public Functions "

		Public Shared Function Create(provider As Provider) As GenericRecognitionPreferences
			If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

			Return New GenericRecognitionPreferences(provider)
		End Function

		Public Overrides Sub PackXml()
			Dim xmlDoc = New XmlDocument()
			Dim objectNode As XmlElement = xmlDoc.CreateElement("object")
			Dim preferencesNode As XmlElement = objectNode.OwnerDocument.CreateElement(Me.GetType.Name)
			objectNode.AppendChild(preferencesNode)
			xmlDoc.AppendChild(objectNode)

			For Each item In RecognitionFolders
				Dim node As XmlElement = xmlDoc.CreateElement("recognitionFolderInfo")
				' Each set gets four attributes, the same values UnPackXml hands back to the
				' RecognitionFoldersInfo constructor in argument order.
				Dim attribute As XmlAttribute = xmlDoc.CreateAttribute("watchFolder") : attribute.Value = item.WatchFolder : node.Attributes.Append(attribute)
				attribute = xmlDoc.CreateAttribute("outputFolder") : attribute.Value = item.OutputFolder : node.Attributes.Append(attribute)
				attribute = xmlDoc.CreateAttribute("errorFolder") : attribute.Value = item.ErrorFolder : node.Attributes.Append(attribute)
				attribute = xmlDoc.CreateAttribute("processedFolder") : attribute.Value = item.ProcessedFolder : node.Attributes.Append(attribute)
				preferencesNode.AppendChild(node)
			Next

			Xml = xmlDoc.OuterXml
		End Sub

		Public Overrides Sub UnPackXml()
			Dim xmlDoc = New XmlDocument()
			xmlDoc.LoadXml(Xml)
			Dim objectNode = TryCast(xmlDoc.SelectSingleNode("object"), XmlElement)
			Dim preferencesNode As XmlElement
			' Without an <object> wrapper, or with an empty one, the root element itself is
			' treated as the preferences element.
			If (objectNode Is Nothing OrElse Not objectNode.HasChildNodes OrElse objectNode.ChildNodes.Count <= 0) Then
				preferencesNode = TryCast(xmlDoc.SelectSingleNode("/*"), XmlElement)
			Else
				preferencesNode = TryCast(objectNode.ChildNodes(0), XmlElement)
			End If
			If (preferencesNode IsNot Nothing) Then
				Dim fileFolderList As XmlNodeList = preferencesNode.SelectNodes("recognitionFolderInfo")
				' Each child must carry all four attributes. A missing one leaves Attributes(name)
				' as Nothing, and .Value then throws NullReferenceException. Results are appended
				' to the existing list rather than replacing it.
				For Each item As XmlNode In fileFolderList
					Dim info = New RecognitionFoldersInfo(item.Attributes("watchFolder").Value, item.Attributes("outputFolder").Value, item.Attributes("errorFolder").Value, item.Attributes("processedFolder").Value)
					RecognitionFolders.Add(info)
				Next
			End If
		End Sub

		''' <summary>
		''' Delegates to the provider's UserPreferences store; this method adds only the null check.
		''' </summary>
		Public Shared Function LoadGenericRecognitionPreferences(provider As Provider) As GenericRecognitionPreferences
			If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

			Return provider.UserPreferences.LoadGenericRecognitionPreferences()
		End Function

		Public Function Clone() As GenericRecognitionPreferences
			Dim preferences = CType(MyBase.Clone(), GenericRecognitionPreferences)
			' A fresh list of newly built entries is assigned, so the clone shares neither the
			' list nor its entries with this instance.
			preferences.RecognitionFolders = New List(Of RecognitionFoldersInfo)

			For Each info In RecognitionFolders
				Dim clonedInfo As New RecognitionFoldersInfo(info.WatchFolder, info.OutputFolder, info.ErrorFolder, info.ProcessedFolder)
				preferences.RecognitionFolders.Add(clonedInfo)
			Next

			Return preferences
		End Function

#End Region

	End Class

	''' <summary>
	''' Simple holder for one folder set; the empty constructor leaves all four paths Nothing.
	''' </summary>
	Public Class RecognitionFoldersInfo

		Public Sub New()
		End Sub

		Public Sub New(watchFolder As String, outputFolder As String, errorFolder As String, processedFolder As String)
			Me.WatchFolder = watchFolder
			Me.OutputFolder = outputFolder
			Me.ErrorFolder = errorFolder
			Me.ProcessedFolder = processedFolder
		End Sub

#Region " Properties "

		Private _WatchFolder As String
		Public Property WatchFolder As String
			Get
				Return _WatchFolder
			End Get
			Set(value As String)
				_WatchFolder = value
			End Set
		End Property

		Private _OutputFolder As String
		Public Property OutputFolder As String
			Get
				Return _OutputFolder
			End Get
			Set(value As String)
				_OutputFolder = value
			End Set
		End Property

		Private _ErrorFolder As String
		Public Property ErrorFolder As String
			Get
				Return _ErrorFolder
			End Get
			Set(value As String)
				_ErrorFolder = value
			End Set
		End Property

		Private _ProcessedFolder As String
		Public Property ProcessedFolder As String
			Get
				Return _ProcessedFolder
			End Get
			Set(value As String)
				_ProcessedFolder = value
			End Set
		End Property

#End Region

	End Class
End Namespace
