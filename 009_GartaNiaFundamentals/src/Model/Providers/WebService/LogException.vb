' Sends exception-log operations to a remote service by packing each call's arguments into a
' WebService.Provider.Request and running it through the web-service provider under its own Job
' code. Save uploads one record as an XML string, and GetUnsended reads a list back from the
' reply's XML text. MarkAsSended passes a plain string and reads no reply.
Namespace Model.Providers.Webservice

	Public Class LogException
		Inherits Providers.Log.LogException

		Public Sub New(provider As WebService.Provider)
			MyBase.New(provider)
		End Sub

		Public ReadOnly Property WebServiceProvider As WebService.Provider
			Get
				' DirectCast throws InvalidCastException if the base Provider is not a
				' WebService.Provider; the constructor only accepts that type.
				WebServiceProvider = DirectCast(Provider, WebService.Provider)
			End Get
		End Property

		Public Overrides Function Save(logException As Model.Log.LogException) As Integer
			Dim request As New WebService.Provider.Request()

			request.Parameters.Add("logException", logException.ToXmlString())

			Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.LogExceptionSave, request)

			' A null server reply stops here, and Nothing returned from an Integer function comes
			' out as 0.
			If response.ServerReturnedNull Then
				Return Nothing
			End If

			' The reply text becomes the Integer result through Visual Basic's string-to-Integer
			' conversion.
			Return response.ToString()
		End Function

		Public Overrides Function GetUnsended() As GartaNiaObjectList(Of Model.Log.LogException)
			Dim request As New WebService.Provider.Request()

			Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.LogExceptionGetUnsended, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Dim logExceptionList As New GartaNiaObjectList(Of Model.Log.LogException)
			Return GartaNiaObjectList(Of Model.Log.LogException).FromXmlString(Provider.LogException, response.ToString())
		End Function

		Public Overrides Sub MarkAsSended(exceptionString As String)
			Dim request As New WebService.Provider.Request()

			request.Parameters.Add("exceptionString", exceptionString)
			WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.LogExceptionMarkAsSended, request)
		End Sub

	End Class


End Namespace
