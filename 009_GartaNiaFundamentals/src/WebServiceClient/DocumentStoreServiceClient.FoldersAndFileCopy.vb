Imports System.IO
Imports CommonEnums
Imports CommonClasses
Imports Newtonsoft.Json
Imports GartaNia.Fundamentals.Enums
Imports StringHelperFunctions

Namespace WebServiceClient
    Partial Public Class DocumentStoreServiceClient

        Inherits ServiceClient

#Region "API Methods"

        ''' <summary>
        ''' Performs an agenda outbox merge in the DOCUMENT STORE service
        ''' </summary>
        ''' <param name="destinationPath">full path to the destination folder in the DOCUMENT STORE service environment</param>
        ''' <param name="agendaItemPath">full path to the agenda item document folder in the DOCUMENT STORE service environment</param>
        ''' <param name="templateAgendaItemOutboxPath">full path to the template agenda item outbox folder in the DOCUMENT STORE service environment</param>
        ''' <param name="agendaMergePropertyListString">string containing agenda properties. Each property to be merged starts with '$' followed by the property code and ends with '$';s</param>
        ''' <returns>No return value</returns>
        Public Async Function PerformAgendaOutboxMergeAsync(destinationPath As String,
                                                            agendaItemPath As String,
                                                            templateAgendaItemOutboxPath As String,
                                                            agendaMergePropertyListString As String) As Task

            Dim request As New PerformAgendaOutboxMergeRequest With {
                    .destinationPath = destinationPath,
                    .agendaItemPath = agendaItemPath,
                    .templateAgendaItemOutboxPath = templateAgendaItemOutboxPath,
                    .agendaMergePropertyListString = agendaMergePropertyListString
                }

            ' Nothing is returned and the response is typed as Object and thrown away. Awaiting
            ' the call still means the merge request has finished before this task completes.
            ' ConfigureAwait(False) keeps the continuation off the caller's synchronization
            ' context, so a caller that blocks on this task from such a context does not deadlock.
            Await SendJsonPostRequestAsync(Of PerformAgendaOutboxMergeRequest, Object)(
                    "PerformAgendaOutboxMerge",
                    request,
                    False,
                    "d",
                    Nothing
                ).ConfigureAwait(False)

        End Function

        ''' <summary>
        ''' Copies a file
        ''' </summary>
        ''' <param name="sourceFileName">source file name (full path)</param>
        ''' <param name="destFileName">target file name (full path)</param>
        ''' <returns>True / False</returns>
        Public Async Function CopyFileAsync(sourceFileName As String,
                                            destFileName As String) As Task(Of Boolean)

            Dim request As New CopyFileRequest With {
                    .sourceFileName = sourceFileName,
                    .destFileName = destFileName
                }

            ' The call is awaited with ConfigureAwait(False), like every call in this class, so
            ' the code after it may run on a thread pool thread.
            Dim serviceResult = Await SendJsonPostRequestAsync(Of CopyFileRequest, Boolean)(
                    "CopyFile",
                    request,
                    False,
                    "d",
                    Nothing
                ).ConfigureAwait(False)

            ' Only the Value of the result is kept. Anything else the result carries is not looked
            ' at before returning.
            Dim returnValue As Boolean = serviceResult.Value

            Return returnValue

        End Function

        ''' <summary>
        ''' Copies a multiple files
        ''' </summary>
        ''' <param name="sourceFileNames">list of source file names (full path)</param>
        ''' <param name="destFileNames">list of target file names (full path)</param>
        ''' <returns>True / False</returns>
        Public Async Function CopyFilesAsync(sourceFileNames As List(Of String),
                                                     destFileNames As List(Of String)) As Task(Of List(Of Boolean))

            ' Both lists are passed as given. No null, empty or length check is made on this side,
            ' so any pairing of sources with targets is left to the service.
            Dim request As New CopyFilesRequest With {
                    .sourceFileNames = sourceFileNames,
                    .destFileNames = destFileNames
                }
            ' The operation name string is sent as is and is independent of this method's name.
            ' Renaming the wrapper does not change which remote operation is called. The remaining
            ' arguments are passed with the same values as in every other method here, so changes
            ' to them should stay consistent across the class.
            Dim serviceResult = Await SendJsonPostRequestAsync(Of CopyFilesRequest, List(Of Boolean))(
                 "CopyFiles",
                 request,
                 False,
                 "d",
                 Nothing
             ).ConfigureAwait(False)

            ' The Boolean list is returned as received from the result. Its count is not checked
            ' against the number of files sent.
            Dim returnValue As List(Of Boolean) = serviceResult.Value

            Return returnValue

        End Function

        ''' <summary>
        ''' Checks and creates the meeting folders within the PublishedAgendas folder
        ''' </summary>
        ''' <param name="externalPublishingPath">publishing path</param>
        ''' <param name="committeeId">committee id</param>
        ''' <param name="meetingId">meeting id</param>
        ''' <param name="year">meeting year</param>
        ''' <param name="meetingIsPublished">meeting is published already</param>
        ''' <returns>AgendaPublish Result</returns>
        Public Async Function CheckCreateExternalFoldersStructureAsync(externalPublishingPath As String,
                                                                       committeeId As String,
                                                                       meetingId As String,
                                                                       year As Integer,
                                                                       meetingIsPublished As Boolean) As Task(Of AgendaExternalPublishResult)

            ' The request fields are named in lower camel case, unlike the method's parameters.
            ' This keeps them the same as the parameter names in each request, so rename with
            ' care.
            Dim request As New CheckCreateExternalFoldersStructureRequest With {
                              .externalPublishingPath = externalPublishingPath,
                              .committeeId = committeeId,
                              .meetingId = meetingId,
                              .year = year,
                              .meetingIsPublished = meetingIsPublished
                          }
            ' The same result type is used here and for the first-agenda folder call, so callers
            ' can handle both publishing paths alike.
            Dim serviceResult = Await SendJsonPostRequestAsync(Of CheckCreateExternalFoldersStructureRequest, AgendaExternalPublishResult)(
                                       "CheckCreateExternalFoldersStructure",
                                       request,
                                       False,
                                       "d",
                                       Nothing
                                   ).ConfigureAwait(False)

            ' The result object is handed back as received. No field of it is inspected here.
            Dim returnValue As AgendaExternalPublishResult = serviceResult.Value

            Return returnValue

        End Function

        ''' <summary>
        ''' Check and Creates the folder structure for the FIRST AGENDA publishing
        ''' </summary>
        ''' <param name="publishingPath">publishing path</param>
        ''' <param name="committeeId">committee id</param>
        ''' <param name="meetingId">meeting id</param>
        ''' <param name="year">meeting year</param>
        ''' <param name="meetingIsPublished">meeting is published already</param>
        ''' <returns>AgendaPublish Result</returns>
        Public Async Function CheckCreateFirstAgendaFoldersStructureAsync(publishingPath As String,
                                                                          committeeId As String,
                                                                          meetingId As String,
                                                                          year As Integer,
                                                                          meetingIsPublished As Boolean) As Task(Of AgendaExternalPublishResult)

            Dim request As New CheckCreateFirstAgendaFoldersStructureRequest With {
                              .publishingPath = publishingPath,
                              .committeeId = committeeId,
                              .meetingId = meetingId,
                              .year = year,
                              .meetingIsPublished = meetingIsPublished
                          }
            ' Apart from the request type and its path field name, this differs from the
            ' external-folder call only by the operation name string.
            Dim serviceResult = Await SendJsonPostRequestAsync(Of CheckCreateFirstAgendaFoldersStructureRequest, AgendaExternalPublishResult)(
                    "CheckCreateFirstAgendaFoldersStructure",
                    request,
                    False,
                    "d",
                    Nothing
                ).ConfigureAwait(False)

            Dim returnValue As AgendaExternalPublishResult = serviceResult.Value

            Return returnValue

        End Function

        ''' <summary>
        ''' Checks if a file exists
        ''' </summary>
        ''' <param name="filePath">full path of the file to check for existence</param>
        ''' <returns>True / False</returns>
        Public Async Function FileExistsAsync(filePath As String) As Task(Of Boolean)

            Dim request As New FileExistsRequest With {
                        .filePath = filePath
                    }

            ' The check is done remotely by the service, not against the local file system.
            ' System.IO is imported, but it is not used for this.
            Dim serviceResult = Await SendJsonPostRequestAsync(Of FileExistsRequest, Boolean)(
                    "FileExists",
                    request,
                    False,
                    "d",
                    Nothing
                ).ConfigureAwait(False)

            Dim returnValue As Boolean = serviceResult.Value

            Return returnValue

        End Function

        ''' <summary>
        ''' Gets document protection state
        ''' </summary>
        ''' <param name="fullDocumentPath">source file name</param>
        ''' <param name="key">a key that is used for COMMITTEE DOCUMENTS, containing the MeetingId_AgendaItemId</param>
        ''' <returns>Protection state of a document</returns>
        Public Async Function GetDocumentProtectionStateAsync(fullDocumentPath As String,
                                                              key As String) As Task(Of DocumentProtectionState)

            Dim request As New GetDocumentProtectionStateRequest With {
                               .fullDocumentPath = fullDocumentPath,
                               .key = key
                           }

            ' The key is forwarded exactly as the caller built it. No format check is made here.
            Dim serviceResult = Await SendJsonPostRequestAsync(Of GetDocumentProtectionStateRequest, DocumentProtectionState)(
                        "GetDocumentProtectionState",
                        request,
                        False,
                        "d",
                        Nothing
                    ).ConfigureAwait(False)

            ' Whatever protection state the result holds is returned unchanged to the caller.
            Dim returnValue As DocumentProtectionState = serviceResult.Value

            Return returnValue

        End Function

#End Region

    End Class
End Namespace
