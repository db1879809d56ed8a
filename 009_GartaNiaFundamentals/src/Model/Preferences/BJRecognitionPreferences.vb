' Holds a preference record made of one output folder and a list of folder sets, each naming a
' watch, progress, error and archive folder, and converts it to and from the XML string kept in
' the inherited Xml property. PackXml builds an <object> wrapper around one element named after
' the runtime type. That element carries outputFolder as an attribute and one
' recognitionFolderInfo child per folder set, and UnPackXml reads the same shape back. Clone
' copies the folder list entry by entry, so the copy can be edited on its own.
Imports System.Text
Imports System.Xml
Imports CommonEnums
Imports CommonClasses

Namespace Model.Preferences
	Public Class BJRecognitionPreferences
		Inherits UserPreferences

		''' <summary>
		''' Friend, so outside code goes through Create, which rejects a null provider before
		''' reaching here.
		''' </summary>
		Friend Sub New(provider As Provider)
			MyBase.New(provider)
			Type = UserPreferencesEnum.BJRecognitionPreferences
		End Sub

#Region " Properties "

		Private _RecognitionFolders As List(Of BJRecognitionFoldersInfo)
		''' <summary>
		''' A read never yields Nothing: a missing list is replaced by an empty one on first access,
		''' so callers can Add straight away. Assigning Nothing only resets it until the next read.
		''' </summary>
		Public Property RecognitionFolders As List(Of BJRecognitionFoldersInfo)
			Get
				If (_RecognitionFolders Is Nothing) Then _RecognitionFolders = New List(Of BJRecognitionFoldersInfo)
				Return _RecognitionFolders
			End Get
			Set(value As List(Of BJRecognitionFoldersInfo))
				_RecognitionFolders = value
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

#End Region

#Region " Public Functions "

		Public Shared Function Create(provider As Provider) As BJRecognitionPreferences
			If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

			Return New BJRecognitionPreferences(provider)
		End Function

		Public Overrides Sub PackXml()
			Dim xmlDoc = New XmlDocument()
			Dim objectNode As XmlElement = xmlDoc.CreateElement("object")
			' The element name comes from the runtime type, so a derived class would write its own
			' name here. UnPackXml does not check this name; it takes the first child of <object>.
			Dim preferencesNode As XmlElement = objectNode.OwnerDocument.CreateElement(Me.GetType.Name)
			objectNode.AppendChild(preferencesNode)
			xmlDoc.AppendChild(objectNode)

			SetAttribute(preferencesNode, "outputFolder", OutputFolder)

			' The four attributes of each child are the same values, and the same order, that
			' UnPackXml passes back into the BJRecognitionFoldersInfo constructor.
			For Each item In RecognitionFolders
				Dim node As XmlElement = xmlDoc.CreateElement("recognitionFolderInfo")
				Dim attribute As XmlAttribute = xmlDoc.CreateAttribute("watchFolder")
				attribute.Value = item.WatchFolder
				node.Attributes.Append(attribute)

				attribute = xmlDoc.CreateAttribute("progressFolder")
				attribute.Value = item.ProgressFolder
				node.Attributes.Append(attribute)

				attribute = xmlDoc.CreateAttribute("errorFolder")
				attribute.Value = item.ErrorFolder
				node.Attributes.Append(attribute)

				attribute = xmlDoc.CreateAttribute("archiveFolder")
				attribute.Value = item.ArchiveFolder
				node.Attributes.Append(attribute)

				preferencesNode.AppendChild(node)
			Next

			Xml = xmlDoc.OuterXml
		End Sub

		Public Overrides Sub UnPackXml()
			Dim xmlDoc = New XmlDocument()
			xmlDoc.LoadXml(Xml)
			Dim objectNode = TryCast(xmlDoc.SelectSingleNode("object"), XmlElement)
			Dim preferencesNode As XmlElement
			' Falls back to the document's root element when there is no <object> wrapper or it
			' has no children, so XML that starts directly with the preferences element is also
			' read.
			If (objectNode Is Nothing OrElse Not objectNode.HasChildNodes OrElse objectNode.ChildNodes.Count <= 0) Then
				preferencesNode = TryCast(xmlDoc.SelectSingleNode("/*"), XmlElement)
			Else
				preferencesNode = TryCast(objectNode.ChildNodes(0), XmlElement)
			End If
			If (preferencesNode IsNot Nothing) Then
				OutputFolder = SerializableObject.GetString(preferencesNode, "outputFolder")

				Dim fileFolderList As XmlNodeList = preferencesNode.SelectNodes("recognitionFolderInfo")
				' Every recognitionFolderInfo child needs all four attributes. A missing one makes
				' Attributes(name) return Nothing, and the .Value access then throws
				' NullReferenceException. Entries are appended to the current list, which is not
				' cleared first.
				For Each item As XmlNode In fileFolderList
					Dim info = New BJRecognitionFoldersInfo(item.Attributes("watchFolder").Value, item.Attributes("progressFolder").Value, item.Attributes("errorFolder").Value, item.Attributes("archiveFolder").Value)
					RecognitionFolders.Add(info)
				Next
			End If
		End Sub

		Public Shared Function LoadBJRecognitionPreferences(provider As Provider) As BJRecognitionPreferences
			If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

			Return provider.UserPreferences.LoadBJRecognitionPreferences()
		End Function

		Public Function Clone() As BJRecognitionPreferences
			' The folder list and each of its entries are rebuilt below, so edits to the clone's
			' folders don't reach this instance.
			Dim preferences = CType(MyBase.Clone(), BJRecognitionPreferences)
			preferences.RecognitionFolders = New List(Of BJRecognitionFoldersInfo)

			For Each info In RecognitionFolders
				Dim clonedInfo As New BJRecognitionFoldersInfo(info.WatchFolder, info.ProgressFolder, info.ErrorFolder, info.ArchiveFolder)
				preferences.RecognitionFolders.Add(clonedInfo)
			Next

			Return preferences
		End Function

#End Region

	End Class

	''' <summary>
	''' Plain holder for one set of four folder paths; the parameterless constructor leaves all of
	''' them Nothing.
	''' </summary>
	Public Class BJRecognitionFoldersInfo

		Public Sub New()
		End Sub

		Public Sub New(watchFolder As String, progressFolder As String, errorFolder As String, archiveFolder As String)
			Me.WatchFolder = watchFolder
			Me.ErrorFolder = errorFolder
			Me.ProgressFolder = progressFolder
			Me.ArchiveFolder = archiveFolder
		End Sub

#Region " Properties "

		Private _ArchiveFolder As String
		Public Property ArchiveFolder As String
			Get
				Return _ArchiveFolder
			End Get
			Set(value As String)
				_ArchiveFolder = value
			End Set
		End Property

		Private _WatchFolder As String
		Public Property WatchFolder As String
			Get
				Return _WatchFolder
			End Get
			Set(value As String)
				_WatchFolder = value
			End Set
		End Property

		Private _ProgressFolder As String
		Public Property ProgressFolder As String
			Get
				Return _ProgressFolder
			End Get
			Set(value As String)
				_ProgressFolder = value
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

#End Region

	End Class
End Namespace
