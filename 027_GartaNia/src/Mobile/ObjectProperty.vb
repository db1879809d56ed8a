' Serializable pair of a string name and a string value, which the only constructor sets together
' from its two arguments.
Imports System.Runtime.Serialization
Namespace Mobile
<Serializable>
<DataContract>
Public Class ObjectProperty

    Public Sub New(name As String, value As String)
        Me.Name = name
        Me.Value = value
    End Sub

    <DataMember>
    Public Property Name As String

    <DataMember>
    Public Property Value As String

End Class
End Namespace
