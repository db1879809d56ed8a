' Reads modification logs from the remote service, either all of them keyed by node type or the
' one for a given node type. The full set is parsed into a GartaNiaDictionary with
' FromXmlStringNew, and a single entry is parsed with ModificationLog.FromXml from the reply
' element. A null reply gives Nothing in both cases.
Namespace Model.Providers.Webservice

	Public Class ModificationLog
		Inherits Providers.Log.ModificationLog

		Public ReadOnly Property WebServiceProvider As WebService.Provider
			Get
				' DirectCast throws InvalidCastException when the base Provider is a different
				' provider type.
				WebServiceProvider = DirectCast(Provider, WebService.Provider)
			End Get
		End Property

		Public Sub New(provider As WebService.Provider)
			MyBase.New(provider)

		End Sub

		Public Overrides Function LoadAll() As GartaNiaDictionary(Of Enums.NodeType, Model.Log.ModificationLog)
			Dim request As New WebService.Provider.Request()
			Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.ModificationLogLoadAll, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			' The dictionary keys are Enums.NodeType values, the same enum that LoadByNodeType
			' sends as its only parameter.
			Return GartaNiaDictionary(Of Enums.NodeType, Model.Log.ModificationLog).FromXmlStringNew(Provider.ModificationLog, response.ToString())
		End Function

		Public Overrides Function LoadByNodeType(nodeType As Enums.NodeType) As Model.Log.ModificationLog

			Dim request As New WebService.Provider.Request()
			request.Parameters.Add("nodeType", nodeType)
			Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.ModificationLogLoadByNodeType, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Return Model.Log.ModificationLog.FromXml(Provider, response.ToXmlElement())
		End Function
	End Class


End Namespace
