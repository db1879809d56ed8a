' Loads document flow folders from the web service. Each method fills a Provider.Request with
' named parameters, runs one Enums.Job through Execute and rebuilds model objects from the reply
' XML. A reply flagged ServerReturnedNull gives Nothing rather than an empty result, so callers
' must check for Nothing.
Namespace Model.Providers.WebService
	Public Class DocumentFlowFolder : Inherits Providers.DocumentFlowFolder

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Exposes the base class's provider as the web-service Provider so Execute can be called;
		''' DirectCast throws InvalidCastException if the object is of another provider type.
		''' </summary>
		Public ReadOnly Property WebServiceProvider() As Provider
			Get
				Return DirectCast(Provider, Provider)
			End Get
		End Property

		Public Overrides Function LoadByType(documentFlowFolderType As Model.Notification.DocumentFlowFolder.FolderTypes) As Model.Notification.DocumentFlowFolder
			Dim request As New Provider.Request
			' The enum is sent as its underlying integer, not as its member name.
			request.Parameters.Add("documentFlowFolderType", CInt(documentFlowFolderType))
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadDocumentFlowFolderByType, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If
			Return Gartania.Fundamentals.Model.Notification.DocumentFlowFolder.FromXml(Provider, response.ToXmlElement)
		End Function

		Public Overrides Function LoadFolders() As GartaNiaDictionary(Of Model.Notification.DocumentFlowFolder.FolderTypes, Model.Notification.DocumentFlowFolder)
			Dim request As New Provider.Request
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadDocumentFlowFolders, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Dim documentFlowFolders As New GartaNiaObjectList(Of Model.Notification.DocumentFlowFolder)
			documentFlowFolders = GartaNiaObjectList(Of Model.Notification.DocumentFlowFolder).FromXmlString(Provider.DocumentFlowFolder, response.ToString)

			Dim documentFlowFolderDictionary As New GartaNiaDictionary(Of Model.Notification.DocumentFlowFolder.FolderTypes, Model.Notification.DocumentFlowFolder)

			' Each folder is keyed by its own FolderType, so callers look folders up by type; the
			' keyed map is built here on the client from the flat list that the job returns.
			For Each folder In documentFlowFolders
				documentFlowFolderDictionary.Add(folder.FolderType, folder)
			Next

			Return documentFlowFolderDictionary
		End Function

	End Class
End Namespace
