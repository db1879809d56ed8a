' Lets a generic dictionary pass through XmlSerializer by implementing IXmlSerializable. Writing
' copies the entries into a plain Dictionary for DataContractSerializer; reading deserializes that
' Dictionary inside the wrapper element and adds each entry to this instance.
Imports System.Collections.Generic
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.Xml.Schema

<Serializable> _
Public Class SerializableDictionary(Of TKey, TValue)
    Inherits Dictionary(Of TKey, TValue)
    Implements IXmlSerializable
#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal dictionary As IDictionary(Of TKey, TValue))
        MyBase.New(dictionary)
    End Sub

    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

#End Region

#Region "IXmlSerializable Members"
    Public Function GetSchema() As XmlSchema Implements IXmlSerializable.GetSchema
        Return Nothing
    End Function

    Public Sub ReadXml(ByVal reader As XmlReader) Implements IXmlSerializable.ReadXml
        Dim serializer As New DataContractSerializer(GetType(Dictionary(Of TKey, TValue)))
        ' XmlSerializer writes the wrapper element itself, so ReadXml must step into it before the
        ' dictionary and out of it afterward, or the reader is left misplaced.
        reader.ReadStartElement()
        Dim items As Dictionary(Of TKey, TValue) = DirectCast(serializer.ReadObject(reader), Dictionary(Of TKey, TValue))
        reader.ReadEndElement()

        For Each item As KeyValuePair(Of TKey, TValue) In items
            ' Add throws on a key that is already present, so reading into a non-empty instance
            ' with an overlapping key fails.
            MyBase.Add(item.Key, item.Value)
        Next
    End Sub
    Public Sub WriteXml(ByVal writer As XmlWriter) Implements IXmlSerializable.WriteXml
        Dim serializer As New DataContractSerializer(GetType(Dictionary(Of TKey, TValue)))
        ' Copying into a plain Dictionary makes the written root match the type that ReadXml's
        ' serializer expects.
        serializer.WriteObject(writer, New Dictionary(Of TKey, TValue)(Me))
    End Sub


#End Region
End Class
