' Saves one merge-log record through the remote service by sending it as an XML string under the
' LogMergeSave job and returning the reply text as the Integer result.
Namespace Model.Providers.Webservice

	Public Class LogMerge
		Inherits Providers.Log.LogMerge

		Public Sub New(provider As WebService.Provider)
			MyBase.New(provider)
		End Sub

		Public ReadOnly Property WebServiceProvider As WebService.Provider
			Get
				WebServiceProvider = DirectCast(Provider, WebService.Provider)
			End Get
		End Property

		Public Overrides Function Save(logMerge As Model.Log.LogMerge) As Integer
			Dim request As New WebService.Provider.Request()

			request.Parameters.Add("logMerge", logMerge.ToXmlString())

			Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.LogMergeSave, request)

			' A null reply returns Nothing, which the Integer return type turns into 0.
			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Return response.ToString()
		End Function


	End Class


End Namespace
