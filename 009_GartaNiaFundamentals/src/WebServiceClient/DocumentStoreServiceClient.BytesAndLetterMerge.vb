' Wraps document-store operations as asynchronous JSON POST calls. Each method copies its
' arguments into a request object, posts it to an endpoint named after the operation through the
' inherited SendJsonPostRequestAsync, and unwraps the reply's Value. Binary content travels as
' Base64 text: the create and append methods encode it before sending, and StreamFileAsync decodes
' it after receiving. ConfigureAwait(False) on every await means continuations do not resume on
' the caller's captured context.
Imports CommonClasses
Imports CommonEnums
Imports SigningEnums

Namespace WebServiceClient
  Partial Public Class DocumentStoreServiceClient
    Inherits ServiceClient

    Public Async Function GetFileSizeAsync(fullDocumentPath As String) As Task(Of Long)
      Dim postContent = New GetFileSizeRequest() With {
        .fullDocumentPath = fullDocumentPath
      }
      ' The returned Long is the service's reply value, taken directly from the response wrapper.
      Return (Await SendJsonPostRequestAsync(Of GetFileSizeRequest, Long)("GetFileSize", postContent, False, "d", Nothing).ConfigureAwait(False)).Value
    End Function

    ''' <summary>
    ''' Sends the filename, startIndex and size, and gets the chunk back as one Base64 string rather
    ''' than raw bytes.
    ''' </summary>
    Public Async Function StreamFileAsync(filename As String, startIndex As Long, size As Integer) As Task(Of Byte())
      Dim postContent = New StreamFileRequest() With {
        .filename = filename,
        .startIndex = startIndex,
        .size = size
      }
      Dim result = (Await SendJsonPostRequestAsync(Of StreamFileRequest, String)("StreamFile", postContent, False, "d", Nothing).ConfigureAwait(False))

      ' A null reply is returned to the caller as Nothing, because System.Convert.FromBase64String throws
      ' on null.
      If result.Value Is Nothing Then
        Return Nothing
      End If

      ' Base64 turns every 4 characters back into 3 bytes. An empty string gives an empty array,
      ' and text that is not valid Base64 throws a FormatException.
      Return System.Convert.FromBase64String(result.Value)
    End Function

    Public Async Function CreateDocumentFromBytesAsync(destinationPath As String, documentBytes As Byte()) As Task(Of Boolean)
      ' Null bytes are sent as a null field because System.Convert.ToBase64String throws on null.
      Dim postContent = New CreateDocumentFromBytesRequest() With {
        .destinationPath = destinationPath,
        .documentBytes = If(documentBytes IsNot Nothing, System.Convert.ToBase64String(documentBytes), Nothing)
      }
      Return (Await SendJsonPostRequestAsync(Of CreateDocumentFromBytesRequest, Boolean)("CreateDocumentFromBytes", postContent, False, "d", Nothing).ConfigureAwait(False)).Value
    End Function

    Public Async Function AppendDocumentFromBytesAsync(destinationPath As String, documentBytes As Byte()) As Task(Of Boolean)
      ' Encodes the same way as CreateDocumentFromBytesAsync, including sending null bytes as a
      ' null field, but posts to the append endpoint.
      Dim postContent = New AppendDocumentFromBytesRequest() With {
        .destinationPath = destinationPath,
        .documentBytes = If(documentBytes IsNot Nothing, System.Convert.ToBase64String(documentBytes), Nothing)
      }
      Return (Await SendJsonPostRequestAsync(Of AppendDocumentFromBytesRequest, Boolean)("AppendDocumentFromBytes", postContent, False, "d", Nothing).ConfigureAwait(False)).Value
    End Function

    Public Async Function PerformLetterMergeAsync(mainFileName As String, sourceFileName As String) As Task
      Dim postContent = New PerformLetterMergeRequest() With {
        .mainFileName = mainFileName,
        .sourceFileName = sourceFileName
      }

      ' The reply is typed as Object and discarded, so the task only reports completion or an
      ' exception.
      Await SendJsonPostRequestAsync(Of PerformLetterMergeRequest, Object)("PerformLetterMerge", postContent, False, "d", Nothing).ConfigureAwait(False)
    End Function

    Public Async Function SaveHtmlToPathAsync(fullPath As String, html As String) As Task
      Dim postContent = New SaveHtmlToPathRequest() With {
        .fullPath = fullPath,
        .html = html
      }

      ' The HTML goes as a plain string field with no encoding step, unlike the byte methods.
      Await SendJsonPostRequestAsync(Of SaveHtmlToPathRequest, Object)("SaveHtmlToPath", postContent, False, "d", Nothing).ConfigureAwait(False)
    End Function

    ''' <summary>
    ''' errorMsg is passed by value as a request field. Any text the service sends back arrives only
    ''' through the returned string.
    ''' </summary>
    Public Async Function DeleteDocumentFolderAndRelatedDocumentFolderAsync(DSPathAndAliasAndDocumentPath As String, errorMsg As String) As Task(Of String)
      Dim postContent = New DeleteDocumentFolderAndRelatedDocumentFolderRequest() With {
        .DSPathAndAliasAndDocumentPath = DSPathAndAliasAndDocumentPath,
        .errorMsg = errorMsg
      }
      Return (Await SendJsonPostRequestAsync(Of DeleteDocumentFolderAndRelatedDocumentFolderRequest, String)("DeleteDocumentFolderAndRelatedDocumentFolder", postContent, False, "d", Nothing).ConfigureAwait(False)).Value
    End Function

    Public Async Function DeleteFromFixedStoreAsync(fixedStorePath As String, destinationFileName As String) As Task(Of Boolean)
      Dim postContent = New DeleteFromFixedStoreRequest() With {
        .fixedStorePath = fixedStorePath,
        .destinationFileName = destinationFileName
      }
      ' Returns the service's Boolean reply unchanged.
      Return (Await SendJsonPostRequestAsync(Of DeleteFromFixedStoreRequest, Boolean)("DeleteFromFixedStore", postContent, False, "d", Nothing).ConfigureAwait(False)).Value
    End Function

  End Class

End Namespace
