' Loads notification folders from the web service, either one folder by type or all folders keyed
' by type. Each method sends an Enums.Job through Execute and rebuilds model objects from the XML
' reply. A null reply gives Nothing to the caller.
Namespace Model.Providers.WebService
	Public Class NotificationFolder : Inherits Providers.NotificationFolder

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' DirectCast throws InvalidCastException if the base provider is not the web-service
		''' Provider.
		''' </summary>
		Public ReadOnly Property WebServiceProvider() As Provider
			Get
				Return DirectCast(Provider, Provider)
			End Get
		End Property

		Public Overrides Function LoadByType(notificationFolderType As Model.Notification.NotificationFolder.FolderTypes) As Model.Notification.NotificationFolder
			Dim request As New Provider.Request
			' The folder type is sent as its integer value.
			request.Parameters.Add("notificationFolderType", CInt(notificationFolderType))
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadNotificationFolderByType, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If
			Return Gartania.Fundamentals.Model.Notification.NotificationFolder.FromXml(Provider, response.ToXmlElement)
		End Function

		Public Overrides Function LoadFolders() As GartaNiaDictionary(Of Model.Notification.NotificationFolder.FolderTypes, Model.Notification.NotificationFolder)
			Dim request As New Provider.Request
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadNotificationFolders, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Dim notificationFolders As New GartaNiaObjectList(Of Model.Notification.NotificationFolder)
			notificationFolders = GartaNiaObjectList(Of Model.Notification.NotificationFolder).FromXmlString(Provider.NotificationFolder, response.ToString)

			Dim notificationFolderDictionary As New GartaNiaDictionary(Of Model.Notification.NotificationFolder.FolderTypes, Model.Notification.NotificationFolder)

			' Keys each folder by its FolderType so callers can fetch a folder by type. The map is
			' built on the client from the flat list that the service returns.
			For Each folder In notificationFolders
				notificationFolderDictionary.Add(folder.FolderType, folder)
			Next

			Return notificationFolderDictionary
		End Function

	End Class
End Namespace
