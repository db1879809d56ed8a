' Describes an external command together with its parameter string, and a list of such items that
' round-trips through XML text. Both values are written as XML attributes on each item element.
' ExternalExecutionList.Clone gives a deep copy by cloning each item. The constructor that takes a
' collection copies only the item references, so the new list shares its items with the source.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.ComponentModel

Namespace Workflow.ActivitiesV1.UITypeEditors.Common
    ''' <summary>
    ''' Define data structure for external execution
    ''' It contains Command (for example report itself or assembly module or web service) 
    ''' and parameters for command execution
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable(), DataContract(), XmlRoot("ExternalExecutionItem")> _
    Public Class ExternalExecutionItem : Implements ICloneable

        <DataMemberAttribute(), DefaultValueAttribute(CType(3, System.UInt32)), XmlAttribute("Command")> _
        Property Command As String

        <DataMemberAttribute(), DefaultValueAttribute(CType(3, System.UInt32)), XmlAttribute("Parameters")> _
        Property Parameters As String

        Public Sub New()
        End Sub

        ''' <summary>
        ''' VB matches the parameter names to the properties without regard to case, so the Me.
        ''' qualifier is what routes each value to the property instead of back to the parameter.
        ''' </summary>
        Public Sub New(ByVal command As String, ByVal parameters As String)

            Me.Command = command
            Me.Parameters = parameters
        End Sub

        ''' <summary>
        ''' Copying the two string references is enough for an independent copy, because strings are
        ''' immutable.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return New ExternalExecutionItem(Me.Command, Me.Parameters)
        End Function

    End Class

    ''' <summary>
    ''' List of data structures for external execution
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class ExternalExecutionList
        Inherits List(Of ExternalExecutionItem)
        Implements ICloneable

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The items are copied by reference, so changing an item through either list changes it in
        ''' both; use Clone for separate items.
        ''' </summary>
        Public Sub New(ByVal collection As IEnumerable(Of ExternalExecutionItem))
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
        ''' Null or empty text gives an empty list. Otherwise the XML is read as
        ''' ExternalExecutionList, so it must have been written from that type by ToXMLString.
        ''' </summary>
        Public Shared Function FromXMLString(ByVal externalListString As String) As ExternalExecutionList
            If String.IsNullOrEmpty(externalListString) Then
                Return New ExternalExecutionList
            Else
                Dim xs As System.Xml.Serialization.XmlSerializer
                Dim sr As System.IO.StringReader
                xs = New System.Xml.Serialization.XmlSerializer(GetType(ExternalExecutionList))
                sr = New System.IO.StringReader(externalListString)
                Return CType(xs.Deserialize(sr), ExternalExecutionList)
            End If
        End Function

        ''' <summary>
        ''' Each item is cloned into a new list, and a Nothing entry raises NullReferenceException.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            Dim oRet As New ExternalExecutionList
            Dim oES As ExternalExecutionItem
            For Each oES In Me
                oRet.Add(CType(oES.Clone, ExternalExecutionItem))
            Next
            Return oRet
        End Function

    End Class
End Namespace
