' Wraps document-store service operations as async client calls, each taking the same path: copy
' the arguments into a request DTO, post it as JSON through the inherited SendJsonPostRequestAsync
' under an operation name, and return the Value of the response. Every call passes the same
' trailing arguments (False, "d", Nothing), so they differ only in operation name, request type
' and result type. No state is shared between methods, and they can be called in any order.
Imports GartaNia.Fundamentals.WebServiceClient.Dto
Imports Newtonsoft.Json
Imports System.Net.Http

Namespace WebServiceClient

    Partial Public Class DocumentStoreServiceClient
        Inherits ServiceClient

        ''' <summary>
        ''' Passes both paths and testType to the service unchanged, with no range or null checks on
        ''' the client side, and returns whatever string the service sends back.
        ''' </summary>
        Public Async Function PerfromanceEvaluation_CheckCopyBetweenHDandDSAsync(homeDirectoryPath As String, documentStorePath As String, testType As Integer) As Task(Of String)

            Dim request As PerfromanceEvaluation_CheckCopyBetweenHDandDSRequest = New PerfromanceEvaluation_CheckCopyBetweenHDandDSRequest() With {
                    .homeDirectoryPath = homeDirectoryPath,
                    .documentStorePath = documentStorePath,
                    .testType = testType
                    }
            ' ConfigureAwait(False) lets the continuation run without the caller's synchronization
            ' context, so a UI thread that blocks on this task does not deadlock waiting to
            ' resume. Value unwraps the response wrapper returned by SendJsonPostRequestAsync.
            Return (Await SendJsonPostRequestAsync(Of PerfromanceEvaluation_CheckCopyBetweenHDandDSRequest, String)("PerfromanceEvaluation_CheckCopyBetweenHDandDS", request, False, "d", Nothing).ConfigureAwait(False)).Value

        End Function

        ''' <summary>
        ''' Sends the same three fields as the check call above, but the response is deserialized
        ''' into a typed result object instead of a plain string.
        ''' </summary>
        Public Async Function PerfromanceEvaluation_CopyBetweenDocumentStoreHomeDirectoryAsync(homeDirectoryPath As String, documentStorePath As String, testType As Integer) As Task(Of PerfromanceEvaluation_CopyBetweenDocumentStoreHomeDirectoryResult)

            Dim request As PerfromanceEvaluation_CopyBetweenDocumentStoreHomeDirectoryRequest = New PerfromanceEvaluation_CopyBetweenDocumentStoreHomeDirectoryRequest() With {
                    .homeDirectoryPath = homeDirectoryPath,
                    .documentStorePath = documentStorePath,
                    .testType = testType
                    }
            Return (Await SendJsonPostRequestAsync(Of PerfromanceEvaluation_CopyBetweenDocumentStoreHomeDirectoryRequest, PerfromanceEvaluation_CopyBetweenDocumentStoreHomeDirectoryResult)("PerfromanceEvaluation_CopyBetweenDocumentStoreHomeDirectory", request, False, "d", Nothing).ConfigureAwait(False)).Value
        End Function

        ''' <summary>
        ''' Sends the same three fields again, so one set of paths and testType can drive all three
        ''' performance calls.
        ''' </summary>
        Public Async Function PerfomanceTest_Copy_ClearTempDirectoryFromGuidFilesAsync(homeDirectoryPath As String, documentStorePath As String, testType As Integer) As Task(Of String)

            Dim request As PerfomanceTest_Copy_ClearTempDirectoryFromGuidFilesRequest = New PerfomanceTest_Copy_ClearTempDirectoryFromGuidFilesRequest() With {
                    .homeDirectoryPath = homeDirectoryPath,
                    .documentStorePath = documentStorePath,
                    .testType = testType
                    }
            Return (Await SendJsonPostRequestAsync(Of PerfomanceTest_Copy_ClearTempDirectoryFromGuidFilesRequest, String)("PerfomanceTest_Copy_ClearTempDirectoryFromGuidFiles", request, False, "d", Nothing).ConfigureAwait(False)).Value

        End Function

        ''' <summary>
        ''' Returns the service's file list as a string array, with no filtering or sorting applied
        ''' here.
        ''' </summary>
        Public Async Function GetListOfFilesAsync(path As String) As Task(Of String())

            Dim request As GetListOfFilesRequest = New GetListOfFilesRequest() With {
                    .path = path
                    }
            Return (Await SendJsonPostRequestAsync(Of GetListOfFilesRequest, String())("GetListOfFiles", request, False, "d", Nothing).ConfigureAwait(False)).Value

        End Function

        ''' <summary>
        ''' Posts the folder path under its own field name, directoryPath, rather than path.
        ''' </summary>
        Public Async Function GetListOfSubFoldersAsync(directoryPath As String) As Task(Of String())

            Dim request As GetListOfSubFoldersRequest = New GetListOfSubFoldersRequest() With {
                    .directoryPath = directoryPath
                    }
            Return (Await SendJsonPostRequestAsync(Of GetListOfSubFoldersRequest, String())("GetListOfSubFolders", request, False, "d", Nothing).ConfigureAwait(False)).Value

        End Function

        ''' <summary>
        ''' Each entry arrives as a preformatted string, so any name and size split has to be parsed
        ''' by the caller.
        ''' </summary>
        Public Async Function GetListOfSubFoldersNamesWithSizeAsync(directoryPath As String) As Task(Of String())

            Dim request As GetListOfSubFoldersNamesWithSizeRequest = New GetListOfSubFoldersNamesWithSizeRequest() With {
                    .directoryPath = directoryPath
                    }
            Return (Await SendJsonPostRequestAsync(Of GetListOfSubFoldersNamesWithSizeRequest, String())("GetListOfSubFoldersNamesWithSize", request, False, "d", Nothing).ConfigureAwait(False)).Value

        End Function

        Public Async Function GetComputerInfoOfDocumentStorePCAsync() As Task(Of String)
            ' No DTO is built here; Nothing is sent as the body with Object as the request type
            ' because the operation takes no parameters.
            Return (Await SendJsonPostRequestAsync(Of Object, String)("GetComputerInfoOfDocumentStorePC", Nothing, False, "d", Nothing).ConfigureAwait(False)).Value
        End Function

    End Class

End Namespace
