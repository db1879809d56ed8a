' Result that carries a list of ObjectProperty name/value entries, which starts empty when the
' object is constructed in code.
Imports System.Runtime.Serialization

Namespace Mobile
<Serializable>
<DataContract>
Public Class GetPropertiesResult
    Inherits MobileOperationResultBase

    <DataMember>
    Public Property ObjectPropertyList() As New List(Of ObjectProperty)

End Class
End Namespace
