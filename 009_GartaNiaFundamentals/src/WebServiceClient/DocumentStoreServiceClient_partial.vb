' Wraps remote document-store operations as asynchronous calls. Each public method copies its
' arguments into a request object of a matching type and posts it as JSON through the inherited
' SendJsonPostRequestAsync, naming the operation after the method without its "Async" suffix. It
' then either discards the reply or returns its Value. The methods keep no state of their own, so
' the class enforces no call order, such as check-out before check-in; that is left to callers and
' the service. Every call passes the same trailing arguments: False, "d" and Nothing.
Imports CommonClasses

Namespace WebServiceClient
  Partial Public Class DocumentStoreServiceClient
    Inherits ServiceClient

    ''' <summary>
    ''' Forwards every report setting, including both property sets and the two lists, exactly as
    ''' given, and returns nothing to the caller.
    ''' </summary>
    Public Async Function CreateReportAsync(documentFileNameWithPath As String,
                                             checkOutToPath As String,
    checkOutFileName As String,
    propertySet As PropertySet,
    openXmlPropertySet As OpenXmlPropertySet,
    useNewMerge As Boolean,
    documentProtectionState As Enums.DocumentProtectionState,
    reportDocumentFolders As List(Of String),
    documentInformationList As List(Of String)) As Task
      ' Each request property is named after the parameter it receives. A new parameter therefore
      ' needs a matching property on CreateReportRequest, or it never reaches the service.
      Dim CreateReportHttpRequest As New CreateReportRequest With {
      .documentFileNameWithPath = documentFileNameWithPath,
      .checkOutToPath = checkOutToPath,
      .checkOutFileName = checkOutFileName,
      .propertySet = propertySet,
      .openXmlPropertySet = openXmlPropertySet,
      .useNewMerge = useNewMerge,
      .documentProtectionState = documentProtectionState,
      .reportDocumentFolders = reportDocumentFolders,
      .documentInformationList = documentInformationList
          }
      ' The Object reply is assigned but never read. Awaiting it still means the returned Task
      ' completes only after the post finishes. ConfigureAwait(False) lets the rest run without
      ' returning to the caller's synchronization context.
      Dim CreateReportHttpResult As HttpResult(Of Object) = Await Me.SendJsonPostRequestAsync(Of CreateReportRequest, Object)("CreateReport", CreateReportHttpRequest, False, "d", Nothing).ConfigureAwait(False)
    End Function

    ''' <summary>
    ''' Sends only the folder and extension strings; any filtering by them happens on the service
    ''' side.
    ''' </summary>
    Public Async Function CleanupFolderAsync(folder As String, extension As String) As Task
      Dim CleanupFolderHttpRequest As New CleanupFolderRequest With {
      .folder = folder,
      .extension = extension
          }
      ' As in CreateReportAsync, the reply is awaited for completion only and its content is
      ' unused.
      Dim CleanupFolderHttpResult As HttpResult(Of Object) = Await Me.SendJsonPostRequestAsync(Of CleanupFolderRequest, Object)("CleanupFolder", CleanupFolderHttpRequest, False, "d", Nothing).ConfigureAwait(False)
    End Function

    ''' <summary>
    ''' Returns the service's Boolean answer for the given path.
    ''' </summary>
    Public Async Function IsPDFEncryptedAsync(documentPath As String) As Task(Of Boolean)
      Dim IsPDFEncryptedHttpRequest As New IsPDFEncryptedRequest With {
      .documentPath = documentPath
          }
      Dim IsPDFEncryptedHttpResult As HttpResult(Of Boolean) = Await Me.SendJsonPostRequestAsync(Of IsPDFEncryptedRequest, Boolean)("IsPDFEncrypted", IsPDFEncryptedHttpRequest, False, "d", Nothing).ConfigureAwait(False)
      ' Value is returned directly, with no check of the HttpResult beyond what the base call
      ' itself does.
      Return IsPDFEncryptedHttpResult.Value
    End Function

    ''' <summary>
    ''' Carries thirteen fields, including key, copy, useAsSource and userAccount, none of which is
    ''' validated or altered here.
    ''' </summary>
    Public Async Function CheckInOfficeDocumentAsync(documentStorePath As String,
documentFileName As String,
checkedOutToPath As String,
checkedOutFileName As String,
propertySet As PropertySet,
openXmlPropertySet As OpenXmlPropertySet,
key As String,
copy As Boolean,
useNewMerge As Boolean,
documentProtectionState As Enums.DocumentProtectionState,
forceMD5Check As Boolean,
useAsSource As Boolean, userAccount As String) As Task(Of Long)
      Dim CheckInOfficeDocumentHttpRequest As New CheckInOfficeDocumentRequest With {
      .documentStorePath = documentStorePath,
      .documentFileName = documentFileName,
      .checkedOutToPath = checkedOutToPath,
      .checkedOutFileName = checkedOutFileName,
      .propertySet = propertySet,
      .openXmlPropertySet = openXmlPropertySet,
      .key = key,
      .copy = copy,
      .useNewMerge = useNewMerge,
      .documentProtectionState = documentProtectionState,
      .forceMD5Check = forceMD5Check,
      .useAsSource = useAsSource,
      .userAccount = userAccount
          }
      ' The Long produced by the service is passed back unchanged, so its meaning is set entirely
      ' by the service.
      Dim CheckInOfficeDocumentHttpResult As HttpResult(Of Long) = Await Me.SendJsonPostRequestAsync(Of CheckInOfficeDocumentRequest, Long)("CheckInOfficeDocument", CheckInOfficeDocumentHttpRequest, False, "d", Nothing).ConfigureAwait(False)
      Return CheckInOfficeDocumentHttpResult.Value
    End Function

    ''' <summary>
    ''' A narrower check-in that sends only the paths, the file names and the MD5 flag, with its own
    ''' request type and operation name.
    ''' </summary>
    Public Async Function CheckInAgendaDecisionAsync(documentStorePath As String,
documentFileName As String,
checkedOutToPath As String,
checkedOutFileName As String,
forceMD5Check As Boolean) As Task(Of Long)
      Dim CheckInAgendaDecisionHttpRequest As New CheckInAgendaDecisionRequest With {
      .documentStorePath = documentStorePath,
      .documentFileName = documentFileName,
      .checkedOutToPath = checkedOutToPath,
      .checkedOutFileName = checkedOutFileName,
      .forceMD5Check = forceMD5Check
          }
      Dim CheckInAgendaDecisionHttpResult As HttpResult(Of Long) = Await Me.SendJsonPostRequestAsync(Of CheckInAgendaDecisionRequest, Long)("CheckInAgendaDecision", CheckInAgendaDecisionHttpRequest, False, "d", Nothing).ConfigureAwait(False)
      Return CheckInAgendaDecisionHttpResult.Value
    End Function

    ''' <summary>
    ''' Returns the service's String reply for the file name as-is; no parsing happens in this
    ''' method.
    ''' </summary>
    Public Async Function ProcessExcelReferencesAsync(fileName As String) As Task(Of String)
      Dim ProcessExcelReferencesHttpRequest As New ProcessExcelReferencesRequest With {
      .fileName = fileName
          }
      Dim ProcessExcelReferencesHttpResult As HttpResult(Of String) = Await Me.SendJsonPostRequestAsync(Of ProcessExcelReferencesRequest, String)("ProcessExcelReferences", ProcessExcelReferencesHttpRequest, False, "d", Nothing).ConfigureAwait(False)
      Return ProcessExcelReferencesHttpResult.Value
    End Function

    ''' <summary>
    ''' Check-out counterpart to the check-in methods, taking the same MD5 flag.
    ''' </summary>
    Public Async Function CheckOutAsync(documentFileNameWithPath As String, checkOutToPath As String, checkOutFileName As String, forceMD5Check As Boolean) As Task
      Dim CheckOutHttpRequest As New CheckOutRequest With {
      .documentFileNameWithPath = documentFileNameWithPath,
      .checkOutToPath = checkOutToPath,
      .checkOutFileName = checkOutFileName,
      .forceMD5Check = forceMD5Check
          }
      ' Awaited only so the caller knows the check-out request has finished; the Object reply is
      ' ignored.
      Dim CheckOutHttpResult As HttpResult(Of Object) = Await Me.SendJsonPostRequestAsync(Of CheckOutRequest, Object)("CheckOut", CheckOutHttpRequest, False, "d", Nothing).ConfigureAwait(False)
    End Function
  End Class

End Namespace
