Imports GartaNia.Fundamentals.Model.Archiving

Namespace Model.Providers.WebService.Archiving

    ''' <summary>
    ''' Web-service implementation of the period document provider. Every method packs its arguments
    ''' into a Provider.Request and runs one server Job. A null server reply becomes a default value
    ''' (False, "" or Nothing) instead of an exception.
    ''' </summary>
    Public Class PeriodDocument
        Inherits Providers.Archiving.PeriodDocument


#Region "Constructor(s)..."

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region


#Region "Properties..."

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                ' Narrows the inherited Provider to the web-service Provider so Execute and
                ' LoggedUserUsed can be called. The cast throws InvalidCastException if the base
                ' holds a provider of another type.
                Return CType(Provider, Provider)
            End Get
        End Property

#End Region


#Region "Public Function(s)..."

        ''' <summary>
        ''' Save documents of a queue item through WebService
        ''' </summary>
        ''' <returns>True if save operation is succesfull, otherwise false. </returns>
        Public Overrides Function SaveAs(ByVal queueId As Integer, ByVal status As QueueItemStatus, ByVal documentsXml As String) As Boolean
            Dim request As New Provider.Request()
            request.Parameters.Add("queueId", queueId)
            ' The enum goes over the wire as its integer value, so renumbering QueueItemStatus
            ' changes what the server receives.
            request.Parameters.Add("Status", CInt(status))
            request.Parameters.Add("documentsXml", documentsXml)
            Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_PeriodDocument_SaveAs, request)

            ' A null reply counts as a failed save. Otherwise the reply text must convert with
            ' CBool, as "True", "False" or a number. Any other text throws InvalidCastException.
            If response.ServerReturnedNull Then
                Return False
            Else
                Return CBool(response.ToString())
            End If
        End Function


        ''' <summary>
        ''' Load content of one converted document throuth WebService
        ''' </summary>
        ''' <param name="fileName">Converted file name</param>
        ''' <param name="periodDocument">Document for converted we call this upload</param>
        ''' <returns>Return string converted </returns>
        ''' <remarks>This function is used only in Form-login mode.</remarks>
        Public Overrides Function UploadConvertedDocumentContent(content As String, fileName As String, periodDocument As Model.Archiving.PeriodDocument) As String
            ' Allowed only in Form-login mode. When LoggedUserUsed is False the call throws before
            ' anything is sent. The file content travels inside the request as a string.
            If WebServiceProvider.LoggedUserUsed = False Then Throw New Exception("You can't use Function UploadConvertedDocumentContent(ByVal content As String, ByVal periodDocument As Model.Archiving.PeriodDocument) in Windows auth mode")

            Dim request As New Provider.Request()
            request.Parameters.Add("content", content)
            request.Parameters.Add("fileName", fileName)
            ' periodDocument is serialized before the call, so it must be set.
            request.Parameters.Add("periodDocument", periodDocument.ToXmlString())

            Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_PeriodDocument_UploadConvertedDocumentContent, request)

            ' An empty string stands for a null server reply, so a caller cannot tell it apart
            ' from an empty result.
            If response.ServerReturnedNull Then
                Return ""
            Else
                Return response.ToString()
            End If
        End Function

        ''' <summary>
        ''' Load one converted document throuth WebService
        ''' </summary>
        ''' <param name="fileName">File name</param>
        ''' <param name="periodDocument">Document for converted we call this upload</param>
        ''' <returns>Return string converted </returns>
        ''' <remarks>This function is not used in Form-login mode.</remarks>
        Public Overrides Function UploadConvertedDocument(fileName As String, periodDocument As Model.Archiving.PeriodDocument) As String
            ' This is the mirror of the check in UploadConvertedDocumentContent: this call is
            ' refused in Form-login mode. It sends only the file name and the document, with no
            ' content.
            If WebServiceProvider.LoggedUserUsed = True Then Throw New Exception("You can't use Function UploadConvertedDocument(ByVal fileName As String, ByVal periodDocument As Model.Archiving.PeriodDocument) in Form-login mode")

            Dim request As New Provider.Request()
            request.Parameters.Add("fileName", fileName)
            request.Parameters.Add("periodDocument", periodDocument.ToXmlString())

            Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_PeriodDocument_UploadConvertedDocumentContent, request)

            If response.ServerReturnedNull Then
                Return ""
            Else
                Return response.ToString()
            End If
        End Function

        ''' <summary>
        ''' Download one converted document throuth WebService
        ''' </summary>
        ''' <param name="fileName">Converted file name</param>
        ''' <param name="periodDocument">Document the converted file belongs to</param>
        Public Overrides Function DownloadConvertedDocument(fileName As String, periodDocument As Model.Archiving.PeriodDocument) As String
            ' Sends the same two parameters as DownloadConvertedDocumentContent and
            ' DeleteConvertedDocument; only the Job differs between these calls.
            Dim request As New Provider.Request()
            request.Parameters.Add("fileName", fileName)
            request.Parameters.Add("periodDocument", periodDocument.ToXmlString())

            Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_PeriodDocument_DownloadConvertedDocument, request)

            If response.ServerReturnedNull Then
                Return ""
            Else
                Return response.ToString()
            End If
        End Function

        ''' <summary>
        ''' Download content of one converted document throuth WebService
        ''' </summary>
        ''' <param name="fileName">Converted file name</param>
        ''' <param name="periodDocument">Document the converted file belongs to</param>
        Public Overrides Function DownloadConvertedDocumentContent(fileName As String, periodDocument As Model.Archiving.PeriodDocument) As String
            Dim request As New Provider.Request()
            request.Parameters.Add("fileName", fileName)
            request.Parameters.Add("periodDocument", periodDocument.ToXmlString())

            Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_PeriodDocument_DownloadConvertedDocumentContent, request)

            ' As with the other string-returning calls, "" covers both a null reply and an empty
            ' one.
            If response.ServerReturnedNull Then
                Return ""
            Else
                Return response.ToString()
            End If
        End Function

        ''' <summary>
        ''' Delete one converted document throuth WebService
        ''' </summary>
        ''' <param name="fileName">Converted file name</param>
        ''' <param name="periodDocument">Document the converted file belongs to</param>
        ''' <returns>True if the document was deleted, otherwise false</returns>
        Public Overrides Function DeleteConvertedDocument(fileName As String, periodDocument As Model.Archiving.PeriodDocument) As Boolean
            Dim request As New Provider.Request()
            request.Parameters.Add("fileName", fileName)
            request.Parameters.Add("periodDocument", periodDocument.ToXmlString())

            Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_PeriodDocument_DeleteConvertedDocument, request)

            ' A null reply reads as "not deleted". Reply text that CBool cannot convert throws.
            If response.ServerReturnedNull Then
                Return False
            Else
                Return CBool(response.ToString())
            End If
        End Function

        ''' <summary>
        ''' Load documents by their status
        ''' </summary>
        ''' <returns> GartaNiaObjectList(Of PeriodDocument)</returns>
        Public Overrides Function LoadDocumentsByState(periodId As Integer, startDate As Date, endDate As Date, startQueueId As Integer, status As PeriodDocumentStatus, number As String) As GartaNiaObjectList(Of Model.Archiving.PeriodDocument)

            Dim request As New Provider.Request()
            request.Parameters.Add("periodId", periodId)
            ' The Date values are sent as given, time of day included. Nothing checks that
            ' startDate precedes endDate.
            request.Parameters.Add("startDate", startDate)
            request.Parameters.Add("endDate", endDate)
            request.Parameters.Add("startQueueId", startQueueId)
            ' The status goes over the wire as its integer value, the same as in SaveAs.
            request.Parameters.Add("status", CInt(status))
            request.Parameters.Add("number", number)

            Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_PeriodDocument_LoadDocumentsByState, request)

            ' Returns Nothing, not an empty list, on a null reply. Callers must test for Nothing
            ' before iterating.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The reply must be the list's XML form for FromXmlString to build the items.
                Return GartaNiaObjectList(Of Model.Archiving.PeriodDocument).FromXmlString(Provider.PeriodDocument, response.ToString)
            End If

        End Function

        ''' <summary>
        ''' Load year of period id
        ''' </summary>
        ''' <param name="periodId"></param>
        ''' <returns>List(Of T)  </returns>
        Public Overrides Function LoadYearsByPeriodId(periodId As Integer) As GartaNiaObjectList(Of Model.Archiving.PeriodDocument)

            Dim request As New Provider.Request()
            request.Parameters.Add("periodId", periodId)
            ' LoadMonthByPeriodIdYear and LoadDayByPeriodIdYearMonth take the same periodId plus a
            ' year, then a month, narrowing this query.
            Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_PeriodDocument_LoadYearsByPeriodId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Archiving.PeriodDocument).FromXmlString(Provider.PeriodDocument, response.ToString())
            End If
        End Function

        ''' <summary>
        ''' Load month of year of period id
        ''' </summary>
        ''' <param name="periodId"></param>
        ''' <param name="year"></param>
        ''' <returns>List(Of T)  </returns>
        Public Overrides Function LoadMonthByPeriodIdYear(periodId As Integer, year As Integer) As GartaNiaObjectList(Of Model.Archiving.PeriodDocument)
            Dim request As New Provider.Request()
            request.Parameters.Add("periodId", periodId)
            ' No range check is made here: a month outside 1 to 12 or any year is passed on as is.
            request.Parameters.Add("year", year)
            Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_PeriodDocument_LoadMonthByPeriodIdYear, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Archiving.PeriodDocument).FromXmlString(Provider.PeriodDocument, response.ToString())
            End If
        End Function

        ''' <summary>
        ''' Load day 
        ''' </summary>
        ''' <param name="periodId"></param>
        ''' <param name="year"></param>
        ''' <param name="month"></param>
        ''' <returns>List(Of T)  </returns>
        Public Overrides Function LoadDayByPeriodIdYearMonth(periodId As Integer, year As Integer, month As Integer) As GartaNiaObjectList(Of Model.Archiving.PeriodDocument)
            Dim request As New Provider.Request()
            request.Parameters.Add("periodId", periodId)
            request.Parameters.Add("year", year)
            request.Parameters.Add("month", month)
            Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_PeriodDocument_LoadDayByPeriodIdYearMonth, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Archiving.PeriodDocument).FromXmlString(Provider.PeriodDocument, response.ToString())
            End If
        End Function

        ''' <summary>
        ''' Load all documents added in queue on specific Date
        ''' </summary>
        ''' <param name="date"></param>
        ''' <returns>List(Of T)  </returns>
        Public Overrides Function LoadByDate([date] As Date) As GartaNiaObjectList(Of Model.Archiving.PeriodDocument)
            Dim request As New Provider.Request()
            request.Parameters.Add("date", [date])

            Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_PeriodDocument_LoadByDate, request)

            ' Returns Nothing on a null reply, the same as the other list loaders.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Archiving.PeriodDocument).FromXmlString(Provider.PeriodDocument, response.ToString())
            End If
        End Function

#End Region

    End Class

End Namespace
