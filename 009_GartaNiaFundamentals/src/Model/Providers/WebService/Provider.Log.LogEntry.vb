' Sends log entry operations to the server through the web service provider: saving, searching,
' updating entry data, cleanup and loads by subscription. Each call builds a Request with named
' parameters and runs it with a Job value. It then parses the response text as an integer or as an
' XML list of entries. A null server result becomes 0 for integer results and Nothing for list
' loads.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
	Public Class LogEntry
		Inherits Model.Providers.Log.LogEntry

#Region "Constructor"
		Public Sub New(ByVal provider As Providers.Webservice.Provider)
			MyBase.New(provider)
		End Sub
#End Region
#Region "Private Properties"
		Public ReadOnly Property WebServiceProvider As Providers.Webservice.Provider
			Get
				' The constructor only accepts a Webservice.Provider, and this cast relies on
				' Provider still holding that type; any other type throws InvalidCastException.
				Return DirectCast(Me.Provider, Providers.Webservice.Provider)
			End Get
		End Property
#End Region

#Region "Public Method"

		Public Overrides Function Save(logEntry As Fundamentals.Model.Log.LogEntry) As Integer
			Dim request As New Model.Providers.WebService.Provider.Request

			' The entry is sent whole as one XML string, and the returned text must parse as an
			' integer.
			request.Parameters.Add("logEntry", logEntry.ToXmlString)

			Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.SaveLog, request)

			If response.ServerReturnedNull Then
				Return 0
			Else
				Return CInt(response.ToString)
			End If
		End Function

		Public Overrides Function LoadLog(searchQuery As Fundamentals.Model.Log.SearchQuery) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry)
			Dim request As New Model.Providers.WebService.Provider.Request

			' The whole SearchQuery is serialized to XML, and no filtering is applied locally to
			' the returned list.
			request.Parameters.Add("searchQuery", searchQuery.ToXmlString)

			Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadLog, request)

			If response.ServerReturnedNull Then
				Return Nothing
			Else
				Dim logEntries As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry)

				' Provider.LogEntry is passed to FromXmlString to build each entry from the list
				' XML.
				Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry).FromXmlString(Provider.LogEntry, response.ToString)
			End If

		End Function

        Public Overrides Sub Update(entryDataId As Integer, entryData As String)
            Dim request As New Model.Providers.WebService.Provider.Request

            request.Parameters.Add("entryDataId", entryDataId)
            request.Parameters.Add("entryData", entryData)

            ' Nothing is read from the response, so any server result is discarded.
            WebServiceProvider.Execute(Job.UpdateLogEntry, request)
        End Sub

        Public Overrides Function Cleanup() As Integer
            Dim request As New Model.Providers.WebService.Provider.Request

            Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.CleanupLog, request)

            If response.ServerReturnedNull Then
                Return 0
            Else
                ' The server's result text is parsed with CInt, e.g. "15" gives 15; a null result
                ' gives 0.
                Return CInt(response.ToString)
            End If
        End Function

        Public Overrides Function AddEntryDataToExistingLog(logEntryId As Integer, entryData As String) As Integer
            Dim request As New Model.Providers.WebService.Provider.Request

            request.Parameters.Add("logEntryId", logEntryId)
            request.Parameters.Add("entryData", entryData)

            ' This uses the same Job.UpdateLogEntry as Update but keys the id as "logEntryId"
            ' instead of "entryDataId", and it reads an integer from the response.
            Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.UpdateLogEntry, request)

            If response.ServerReturnedNull Then
                Return 0
            Else
                Return CInt(response.ToString)
            End If
        End Function

        Public Overrides Function LoadBySubscriptionId(subscriptionId As Integer, loadOwnRecords As Boolean) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry)
            Dim request As New Model.Providers.WebService.Provider.Request()

            request.Parameters.Add("subscriptionId", subscriptionId)
            ' Both values go to the server unchanged, and no local filtering of the returned
            ' entries follows.
            request.Parameters.Add("loadOwnRecords", loadOwnRecords)


            Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadLogBySubscriptionId, request)

            ' A single-line early return; otherwise the list is parsed the same way as in LoadLog.
            If response.ServerReturnedNull Then Return Nothing

            Dim records As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry)

            Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry).FromXmlString(Provider.LogEntry, response.ToString)
        End Function

        Public Overrides Function LoadUnsent(subscriptionUserId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry)
            Dim request As New Model.Providers.WebService.Provider.Request

            request.Parameters.Add("subscriptionUserId", subscriptionUserId)

            Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadUnsentLogBySubscriptionUserId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim log As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry)

                ' The entries for one subscription user are parsed from the XML text with the same
                ' factory as LoadLog.
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry).FromXmlString(Provider.LogEntry, response.ToString)
            End If
        End Function

        Public Overrides Function LoadNextLogEntries(currentLogEntryId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Log.LogEntry)
            Throw New NotImplementedException("LoadNextLogEntries")
        End Function

        Public Overrides Function LoadEntryByRecordId(recordId As Integer, tableId As TableId, actionId As Model.Log.LogEntry.ActionType) As GartaNia.Fundamentals.Model.Log.LogEntry
            Throw New NotImplementedException("LoadEntryByRecordId")
        End Function

        Public Overrides Function LoadEntryByRecordIdAndUserId(recordId As Integer, tableId As TableId) As GartaNia.Fundamentals.Model.Log.LogEntry
            Throw New NotImplementedException("LoadEntryByRecordId")
        End Function
#End Region

	End Class
End Namespace
