' Data contract that returns a document to a mobile caller as a byte array, a string or both, with
' its content type, disposition and extension, on top of the fields inherited from
' MobileOperationResultBase.
Imports System.Runtime.Serialization
Namespace Mobile
<Serializable>
<DataContract>
Public Class GetDocumentResult
    Inherits MobileOperationResultBase

    <DataMember>
    Public Property Content As Byte() = Nothing

    <DataMember>
    Public Property ContentString As String = Nothing

    <DataMember>
    Public Property IsNativeDocument As Boolean = False

    <DataMember>
    Public Property ContentType As String

    <DataMember>
    Public Property ContentDisposition As String

    <DataMember>
    Public Property Extension As String

End Class
End Namespace
