' Each method is a thin async client wrapper for one document-store service operation. It copies
' its arguments into the matching request object and posts it as JSON through
' SendJsonPostRequestAsync, passing the operation name and the same fixed trailing arguments every
' time. It then returns the reply's Value unchanged. No state is kept between calls, so the
' methods can be called in any order, and any work on the files happens wherever the service does
' it.
Imports CommonEnums
Imports System.ServiceModel
Imports GartaNia.Fundamentals.ServiceReferenceDocumentStore
Imports CommonClasses

Namespace WebServiceClient
Partial Public Class DocumentStoreServiceClient
    Inherits ServiceClient

    ''' <summary>
    ''' Posts the source and destination paths to "ConvertExcelToPdfUsingAspose". The Boolean
    ''' returned is whatever the service's reply carries in Value, not a local check that the
    ''' destination file exists.
    ''' </summary>
    Public Async Function ConvertExcelToPdfUsingAsposeAsync(sourcePath As String, destinationPath As String) As Task(Of Boolean)
        Dim request = New ConvertExcelToPdfUsingAsposeRequest With {
            .sourcePath = sourcePath,
            .destinationPath = destinationPath
        }
        ' ConfigureAwait(False) lets the continuation run off the caller's synchronization
        ' context. A caller that blocks on this task from a UI thread therefore does not deadlock
        ' waiting for that context.
        Dim result = Await SendJsonPostRequestAsync(Of ConvertExcelToPdfUsingAsposeRequest, Boolean)("ConvertExcelToPdfUsingAspose", request, False, "d", Nothing).ConfigureAwait(False)
        Return result.Value
    End Function

    ''' <summary>
    ''' Same request shape and result handling as the Excel conversion, aimed at the
    ''' "ConvertPowerPointToPdf" operation.
    ''' </summary>
    Public Async Function ConvertPowerPointToPdfUsingAsposeAsync(sourcePath As String, destinationPath As String) As Task(Of Boolean)
        Dim request = New ConvertPowerPointToPdfUsingAsposeRequest With {
            .sourcePath = sourcePath,
            .destinationPath = destinationPath
        }
        Dim result = Await SendJsonPostRequestAsync(Of ConvertPowerPointToPdfUsingAsposeRequest, Boolean)("ConvertPowerPointToPdfUsingAspose", request, False, "d", Nothing).ConfigureAwait(False)
        Return result.Value
    End Function

    ''' <summary>
    ''' Same request shape and result handling as the Excel conversion, aimed at the
    ''' "ConvertMsgToPdf" operation.
    ''' </summary>
    Public Async Function ConvertMsgToPdfAsync(sourcePath As String, destinationPath As String) As Task(Of Boolean)
        Dim request = New ConvertMsgToPdfRequest With {
            .sourcePath = sourcePath,
            .destinationPath = destinationPath
        }
        Dim result = Await SendJsonPostRequestAsync(Of ConvertMsgToPdfRequest, Boolean)("ConvertMsgToPdf", request, False, "d", Nothing).ConfigureAwait(False)
        Return result.Value
    End Function

    ''' <summary>
    ''' Sends only the full path and returns the SigningProperties object deserialized from the
    ''' reply.
    ''' </summary>
    Public Async Function ExtractSigningPropertiesAsync(fullPath As String) As Task(Of SigningProperties)
        Dim request = New ExtractSigningPropertiesRequest With {
            .fullPath = fullPath
        }
        Dim result = Await SendJsonPostRequestAsync(Of ExtractSigningPropertiesRequest, SigningProperties)("ExtractSigningProperties", request, False, "d", Nothing).ConfigureAwait(False)
        Return result.Value
    End Function

    ''' <summary>
    ''' Forwards all six arguments unchanged, including both property sets, the key, the merge flag
    ''' and the protection state. The service's String reply is returned as the method's result.
    ''' </summary>
    Public Async Function CheckOutOfficeDocument_CloudVersionAsync(ByVal documentFileNameWithPath As String, ByVal propertySet As PropertySet,
                                openXmlPropertySet As OpenXmlPropertySet, ByVal key As String, useNewMerge As Boolean,
                                documentProtectionState As Enums.DocumentProtectionState) As Task(Of String)
        Dim request = New CheckOutOfficeDocument_CloudVersionRequest With {
            .documentFileNameWithPath = documentFileNameWithPath,
            .propertySet = propertySet,
            .openXmlPropertySet = openXmlPropertySet,
            .key = key,
            .useNewMerge = useNewMerge,
            .documentProtectionState = documentProtectionState
        }
        Dim result = Await SendJsonPostRequestAsync(Of CheckOutOfficeDocument_CloudVersionRequest, String)("CheckOutOfficeDocument_CloudVersion", request, False, "d", Nothing).
            ConfigureAwait(False)
        If result.Value Is Nothing Then Return Nothing
        Return result.Value
    End Function

    ''' <summary>
    ''' Passes the store path, source path and destination file name as separate fields, so the
    ''' service builds the target location itself.
    ''' </summary>
    Public Async Function CopyToFixedStoreAsync(fixedStorePath As String, sourceFilePath As String, destinationFileName As String) As Task(Of Boolean)
        Dim request = New CopyToFixedStoreRequest With {
            .fixedStorePath = fixedStorePath,
            .sourceFilePath = sourceFilePath,
            .destinationFileName = destinationFileName
        }
        Dim result = Await SendJsonPostRequestAsync(Of CopyToFixedStoreRequest, Boolean)("CopyToFixedStore", request, False, "d", Nothing).ConfigureAwait(False)
        Return result.Value
    End Function

    ''' <summary>
    ''' Returns the list of merge-field names read from the template, as deserialized from the
    ''' reply.
    ''' </summary>
    Public Async Function GetOfficeDocumentMergeFieldsAsync(templateFile As String, key As String, documentProtectionState As Enums.DocumentProtectionState) As Task(Of List(Of String))
        Dim request = New GetOfficeDocumentMergeFieldsRequest With {
            .templateFile = templateFile,
            .key = key,
            .documentProtectionState = documentProtectionState
        }
        Dim result = Await SendJsonPostRequestAsync(Of GetOfficeDocumentMergeFieldsRequest, List(Of String))("GetOfficeDocumentMergeFields", request, False, "d", Nothing).ConfigureAwait(False)
        Return result.Value
    End Function
End Class
End Namespace
