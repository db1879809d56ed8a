' Wraps each call's arguments in a request object and posts it as JSON to a named service
' operation through the inherited SendJsonPostRequestAsync. The methods share no state in this
' class, so they can be called in any order. Each awaits with ConfigureAwait(False), so the code
' after the call does not resume on the caller's synchronization context. Operations typed with
' Object as the response return nothing, and the others return the typed Value of the response.
Imports System.IO
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Net.Http.Headers
Imports CommonEnums
Imports CommonClasses
Namespace WebServiceClient
Partial Public Class DocumentStoreServiceClient
    Inherits ServiceClient

    ''' <summary>
    ''' The overwrite flag is passed to the service unchanged, and the paths are not checked on the
    ''' client side.
    ''' </summary>
    Public Async Function CopyDocumentAsync(sourcePath As String, destinationPath As String, overwrite As Boolean) As Task

        Dim request As New CopyDocumentRequest With {
            .sourcePath = sourcePath,
            .destinationPath = destinationPath,
            .overwrite = overwrite
        }

        ' Object is used as the response type because no result is read. Finishing the await is
        ' the only sign that the copy completed. The False, "d" and Nothing arguments are the same
        ' in every call in this class.
        Await SendJsonPostRequestAsync(Of CopyDocumentRequest, Object)("CopyDocument", request, False, "d", Nothing).ConfigureAwait(False)

    End Function

    Public Async Function ExistsInDocumentStoreAsync(documentFullPath As String) As Task(Of Boolean)

        Dim request As New ExistsInDocumentStoreRequest With {
            .documentFullPath = documentFullPath
        }

        ' The reply is read as a Boolean, and only its Value is returned to the caller.
        Dim result = Await SendJsonPostRequestAsync(Of ExistsInDocumentStoreRequest, Boolean)("ExistsInDocumentStore", request, False, "d", Nothing).ConfigureAwait(False)
        Return result.Value

    End Function

    Public Async Function CopyDocumentAsPdfAsync(sourcePath As String, destinationPath As String) As Task

        Dim request As New CopyDocumentAsPdfRequest With {
            .sourcePath = sourcePath,
            .destinationPath = destinationPath
        }

        ' The destination is sent exactly as given, with no check of its extension on this side.
        Await SendJsonPostRequestAsync(Of CopyDocumentAsPdfRequest, Object)("CopyDocumentAsPdf", request, False, "d", Nothing).ConfigureAwait(False)

    End Function


    ''' <summary>
    ''' The four paths and the property string are sent unchanged in one request. Any merge
    ''' properties must already be combined into agendaMergePropertyListString, because no
    ''' serialization happens here.
    ''' </summary>
    Public Async Function PerformAgendaMergeAsync(destinationPath As String, templateAgendaTotalPath As String, templateAgendaItemPath As String, templateAgendaItemDecisionPath As String, agendaMergePropertyListString As String) As Task

        Dim request As New PerformAgendaMergeRequest With {
            .destinationPath = destinationPath,
            .templateAgendaTotalPath = templateAgendaTotalPath,
            .templateAgendaItemPath = templateAgendaItemPath,
            .templateAgendaItemDecisionPath = templateAgendaItemDecisionPath,
            .agendaMergePropertyListString = agendaMergePropertyListString
        }

        Await SendJsonPostRequestAsync(Of PerformAgendaMergeRequest, Object)("PerformAgendaMerge", request, False, "d", Nothing).ConfigureAwait(False)

    End Function

    Public Async Function ConvertWordToPdfUsingAsposeAsync(sourcePath As String, destinationPath As String) As Task(Of Boolean)

        Dim request As New ConvertWordToPdfUsingAsposeRequest With {
            .sourcePath = sourcePath,
            .destinationPath = destinationPath
        }

        Dim result = Await SendJsonPostRequestAsync(Of ConvertWordToPdfUsingAsposeRequest, Boolean)("ConvertWordToPdfUsingAspose", request, False, "d", Nothing).ConfigureAwait(False)
        Return result.Value

    End Function

    ''' <summary>
    ''' Returns the Long from the reply's Value, and the service alone decides what that number
    ''' means. keepReadOnly and enableMSGConversion are passed through without being interpreted.
    ''' </summary>
    Public Async Function CopyAsync(documentStorePath As String, documentFileName As String, checkedOutToPath As String, checkedOutFileName As String, keepReadOnly As Boolean, enableMSGConversion As Boolean) As Task(Of Long)

        Dim request As New CopyRequest With {
            .documentStorePath = documentStorePath,
            .documentFileName = documentFileName,
            .checkedOutToPath = checkedOutToPath,
            .checkedOutFileName = checkedOutFileName,
            .keepReadOnly = keepReadOnly,
            .enableMSGConversion = enableMSGConversion
        }

        Dim result = Await SendJsonPostRequestAsync(Of CopyRequest, Long)("Copy", request, False, "d", Nothing).ConfigureAwait(False)
        Return result.Value

    End Function

    Public Async Function DeleteDocumentAsync(path As String) As Task

        Dim request As New DeleteDocumentRequest With {
            .path = path
        }

        Await SendJsonPostRequestAsync(Of DeleteDocumentRequest, Object)("DeleteDocument", request, False, "d", Nothing).ConfigureAwait(False)

    End Function

    ''' <summary>
    ''' agendaItemForMergeListString is forwarded as a single string, in the same way as the
    ''' property string in PerformAgendaMergeAsync.
    ''' </summary>
    Public Async Function CreateAllDecisionsPdfAsync(destinationPath As String, agendaItemForMergeListString As String) As Task

        Dim request As New CreateAllDecisionsPdfRequest With {
            .destinationPath = destinationPath,
            .agendaItemForMergeListString = agendaItemForMergeListString
        }

        Await SendJsonPostRequestAsync(Of CreateAllDecisionsPdfRequest, Object)("CreateAllDecisionsPdf", request, False, "d", Nothing).ConfigureAwait(False)

    End Function

End Class
End Namespace
