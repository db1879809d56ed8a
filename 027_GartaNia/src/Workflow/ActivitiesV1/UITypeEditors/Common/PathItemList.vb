' Describes one path element by name, node type, project type id and position, and a list of such
' elements that round-trips through XML text. Every field is written as an XML attribute.
' PathItemList.Clone gives a deep copy by cloning each item. The constructor that takes a
' collection copies only the references, so that list shares its items with the source.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.ComponentModel

Namespace Workflow.ActivitiesV1.UITypeEditors.Common
    ''' <summary>
    ''' Define data structure for path item
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable(), DataContract(), XmlRoot("PathItem")> _
    Public Class PathItem : Implements ICloneable

        <DataMemberAttribute(), DefaultValueAttribute(CType(3, System.UInt32)), XmlAttribute("Name")> _
        Property Name As String

        <DataMemberAttribute(), DefaultValueAttribute(CType(3, System.UInt32)), XmlAttribute("ItemType")> _
        Property ItemType As NodeType

        <DataMemberAttribute(), DefaultValueAttribute(CType(3, System.UInt32)), XmlAttribute("ProjectTypeId")> _
        Property ProjectTypeId As Integer

        <DataMemberAttribute(), DefaultValueAttribute(CType(3, System.UInt32)), XmlAttribute("ItemIndex")> _
        Property ItemIndex As Integer

        Public Sub New()
        End Sub


        ''' <summary>
        ''' ItemIndex is not a parameter and stays 0, and projectTypeId is 0 when omitted.
        ''' </summary>
        Public Sub New(ByVal name As String, itemType As NodeType, Optional projectTypeId As Integer = 0)


            Me.Name = name
            Me.ItemType = itemType
            Me.ProjectTypeId = projectTypeId
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' ItemIndex is copied through the object initializer because the constructor cannot
            ' take it; without that, the copy's position would reset to 0.
            Return New PathItem(Me.Name, Me.ItemType, Me.ProjectTypeId) With {.ItemIndex = Me.ItemIndex}
        End Function

    End Class

    ''' <summary>
    ''' List of data structures for path items
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class PathItemList
        Inherits List(Of PathItem)
        Implements ICloneable

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The items are copied by reference, so both lists share the same PathItem objects.
        ''' </summary>
        Public Sub New(ByVal collection As IEnumerable(Of PathItem))
            MyBase.new(collection)
        End Sub

        Public Function ToXMLString() As String
            Dim sw As System.IO.StringWriter
            Dim xMLBuilder As New System.Text.StringBuilder()

            Dim xs As System.Xml.Serialization.XmlSerializer
            sw = New System.IO.StringWriter(xMLBuilder)
            xs = New System.Xml.Serialization.XmlSerializer(Me.GetType())
            xs.Serialize(sw, Me)
            sw.Close()

            Return xMLBuilder.ToString()
        End Function

        ''' <summary>
        ''' Null or empty text gives an empty list. Otherwise the XML must have been written from
        ''' PathItemList, because that is the type it is read as.
        ''' </summary>
        Public Shared Function FromXMLString(ByVal externalListString As String) As PathItemList
            If String.IsNullOrEmpty(externalListString) Then
                Return New PathItemList
            Else
                Dim xs As System.Xml.Serialization.XmlSerializer
                Dim sr As System.IO.StringReader
                xs = New System.Xml.Serialization.XmlSerializer(GetType(PathItemList))
                sr = New System.IO.StringReader(externalListString)
                Return CType(xs.Deserialize(sr), PathItemList)
            End If
        End Function

        ''' <summary>
        ''' Each item is cloned into a new list, and a Nothing entry raises NullReferenceException.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            Dim oRet As New PathItemList
            Dim oES As PathItem
            For Each oES In Me
                oRet.Add(CType(oES.Clone, PathItem))
            Next
            Return oRet
        End Function

    End Class
End Namespace
