' Keeps string keys named for approvers, errors, created objects, documents and responses, an
' activity-property prefix and a one-day delay limit as public constants, so every user shares one
' spelling.
Namespace Workflow.Constants
    Public Class ActivityConstants
        Public Const CONST_APPROVER_ID = "approverId"
        Public Const CONST_APPROVER_NAME = "approverName"
        Public Const CONST_ERROR_MESSAGE As String = "errorMessage"
        Public Const CONST_CREATED_OBJECT_ID = "createdObjectId"
        Public Const CONST_ACTIVITY_PROPERTY_PREFIX = "ActivityProperty_3DE3A1DD_0E27_4be4_91BF_892B14A13BEF"

        ''' <summary>
        ''' One tick is 100 nanoseconds, the TimeSpan unit.
        ''' </summary>
        Public Const CONST_MAX_DELAY_TICKS As Long = 864000000000 '24*3600*1000*10000'=24 hours
        Public Const CONST_DOCUMENT_CONTENT = "documentContent"
        Public Const CONST_DOCUMENT_ID = "documentId"

        Public Const CONST_STATUS_CODE As String = "statusCode"
        Public Const CONST_RESPONSE = "response"
        Public Const CONST_SERVER_ERROR_MESSAGE = "serverErrorMessage"
        Public Const CONST_PARSING_ERROR_MESSAGEE = "parsingErrorMessage"
    End Class
End Namespace
