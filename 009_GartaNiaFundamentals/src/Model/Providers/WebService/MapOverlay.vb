' Remote data access for map overlays covers loading all of them or one, checking a name, saving
' and deleting, and each call sends a parameter request to the web-service provider under its own
' Job code. Lists come back as XML text parsed by GartaNiaObjectList.FromXmlString, a single
' overlay comes back as an XML element parsed by MapOverlay.FromXml, and scalar answers come back
' as text converted with CBool or CInt. A null server reply becomes Nothing, so the Boolean and
' Integer methods then yield False and 0.
Option Explicit On
Option Strict On

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.WebService

	Public Class MapOverlay
		Inherits Providers.MapOverlay

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public ReadOnly Property WebServiceProvider As Provider
			Get
				' DirectCast throws InvalidCastException when the base Provider is not the
				' web-service Provider type.
				WebServiceProvider = DirectCast(Provider, Provider)
			End Get
		End Property

		Public Overrides Function LoadAll() As GartaNiaObjectList(Of MapLocalization.MapOverlay)
			Dim request As New Provider.Request()
			Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.MapOverlayLoadAll, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Dim returnList As New GartaNiaObjectList(Of MapLocalization.MapOverlay)
			Return GartaNiaObjectList(Of MapLocalization.MapOverlay).FromXmlString(Provider.MapOverlay, response.ToString())

		End Function

		Public Overrides Function CheckName(mapOverlayId As Integer, mapName As String) As Boolean
			Dim request As New Provider.Request()

			request.Parameters.Add("mapOverlayId", mapOverlayId)
			request.Parameters.Add("mapName", mapName)

			Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.MapOverlayCheckName, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			' CBool accepts "True" or "False" and numeric text, where nonzero gives True; other
			' text throws InvalidCastException.
			Return CBool(response.ToString())
		End Function


		Public Overrides Function Save(MapOverlay As GartaNia.Fundamentals.Model.MapLocalization.MapOverlay) As Integer
			Dim request As New Provider.Request()

			request.Parameters.Add("mapOverlay", MapOverlay.ToXmlString())

			Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.MapOverlaySave, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			' The reply text is parsed with CInt, and text that is not numeric throws
			' InvalidCastException.
			Return CInt(response.ToString())
		End Function

		Public Overrides Function LoadById(mapOverlayId As Integer) As MapLocalization.MapOverlay
			Dim request As New Provider.Request()

			request.Parameters.Add("mapOverlayId", mapOverlayId)
			Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.MapOverlayLoadById, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			' A single overlay is rebuilt from the reply as an XML element rather than from its
			' string form.
			Return GartaNia.Fundamentals.Model.MapLocalization.MapOverlay.FromXml(Provider, response.ToXmlElement())
		End Function


		Public Overrides Sub Delete(mapOverlayId As Integer)
			Dim request As New Provider.Request()

			request.Parameters.Add("mapOverlayId", mapOverlayId)

			' Only the id is sent, and whatever Execute returns is not read.
			WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.MapOverlayDelete, request)
		End Sub
	End Class


End Namespace
