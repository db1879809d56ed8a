' Reads and updates a user's offline modification log through the remote service. LoadByUserId
' parses the reply element with OfflineModificationLog.FromXml and returns Nothing on a null
' reply. UpdateLastSync sends the user id under its own job and reads no reply.
Namespace Model.Providers.Webservice

	Public Class OfflineModificationLog
		Inherits Providers.Log.OfflineModificationLog

		Public ReadOnly Property WebServiceProvider As WebService.Provider
			Get
				WebServiceProvider = DirectCast(Provider, WebService.Provider)
			End Get
		End Property

		Public Sub New(provider As WebService.Provider)
			MyBase.New(provider)

		End Sub

		Public Overrides Function LoadByUserId(userId As Integer) As Model.Log.OfflineModificationLog

			Dim request As New WebService.Provider.Request()
			request.Parameters.Add("userId", userId)
			Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.OfflineModificationLogLoadByUserId, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Return Model.Log.OfflineModificationLog.FromXml(Provider, response.ToXmlElement())

		End Function

		Public Overrides Sub UpdateLastSync(userId As Integer)

			Dim request As New WebService.Provider.Request()
			request.Parameters.Add("userId", userId)
			' Execute's result is not used, so this Sub gives the caller nothing to inspect.
			WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.OfflineModificationLogUpdateLastSync, request)

		End Sub

	End Class


End Namespace
