' A generic list of T with shared helpers that turn a B into XML text and back, using a
' DataContractSerializer for B and an in-memory stream. The list items and the serialized type B
' are separate type parameters.
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Text


<Serializable, CollectionDataContract> _
Public Class DataContractSerializedList(Of T, B)
    Inherits System.Collections.Generic.List(Of T)


    Public Shared Function Serialize(ByVal b As B) As String
        Dim Serializer As New DataContractSerializer(GetType(B))
        Using stream As New MemoryStream()
            Serializer.WriteObject(stream, b)
            ' Rewinds the stream after writing, so ReadToEnd starts from the first byte rather
            ' than the end.
            stream.Position = 0
            ' WriteObject on a stream writes UTF-8 XML, so the text is decoded with the same
            ' encoding.
            Using sr As New StreamReader(stream, Encoding.UTF8)
                Return sr.ReadToEnd
            End Using
        End Using
    End Function

    Public Shared Function Deserialize(ByVal serializedString As String) As B

        Dim Serializer As New DataContractSerializer(GetType(B))


        Using stream As New MemoryStream()
            Using sw As New StreamWriter(stream)
                sw.Write(serializedString)
                sw.Flush()

                stream.Position = 0

                Return CType(Serializer.ReadObject(stream), B)
            End Using
        End Using

    End Function

End Class
