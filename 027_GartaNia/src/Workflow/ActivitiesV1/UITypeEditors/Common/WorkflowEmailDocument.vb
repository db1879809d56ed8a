' Describes one document attached to a workflow email, with its Id, title, location, send type and
' image serialized as XML attributes and as data-contract members. Clone makes copies. Equality
' compares everything except Image, so two entries for the same document with different icons
' count as the same.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace Workflow.ActivitiesV1.UITypeEditors.Common
    <Serializable()>
    <DataContract()>
    <XmlRoot("WorkflowEmailDocument")>
    Public Class WorkflowEmailDocument
        Implements ICloneable

#Region "Constructors"
        Public Sub New()
        End Sub

        Public Sub New(id As Integer, title As String, location As String, sendType As Workflow.ActivitiesV1.DocumentVersionSendType, image As Fundamentals.Enums.Images)
            Me.Id = id
            Me.Title = title
            Me.Location = location
            Me.SendType = sendType
            Me.Image = image
        End Sub
#End Region

#Region "Public Properties"

        ''' <summary>
        ''' DefaultValue makes the XML serializer leave the attribute out when it equals the
        ''' default, e.g. Id 0 or an empty Title; on reading, a missing Title stays Nothing rather
        ''' than empty, which Equals treats as the same.
        ''' </summary>
        <DataMember()>
        <DefaultValue(0)>
        <XmlAttribute("Id")>
        Public Property Id As Integer


        <DataMember()>
        <DefaultValue(0)>
        <XmlAttribute("Image")>
        Public Property Image As Fundamentals.Enums.Images

        <DataMember()>
        <DefaultValue("")>
        <XmlAttribute("Title")>
        Public Property Title As String

        <DataMember()>
        <DefaultValue("")>
        <XmlAttribute("Location")>
        Public Property Location As String

        <DataMember()>
        <DefaultValue(0)>
        <XmlAttribute("SendType")>
        Public Property SendType As Workflow.ActivitiesV1.DocumentVersionSendType
#End Region

#Region "Public Methods"
        Public Function Clone() As Object Implements ICloneable.Clone
            ' Every field is a value type or a String, so the copy shares no changeable state with
            ' the original.
            Return New WorkflowEmailDocument(Me.Id, Me.Title, Me.Location, Me.SendType, Me.Image)
        End Function

        ''' <summary>
        ''' Id and SendType must match, and Title and Location must match ignoring case. Image is
        ''' not compared. A Nothing Title or Location on either side is treated as empty.
        ''' </summary>
        Public Overrides Function Equals(o As Object) As Boolean
            If Not TypeOf o Is WorkflowEmailDocument Then
                Return False
            End If
            Dim wed As WorkflowEmailDocument = CType(o, WorkflowEmailDocument)

            ' Id 3, Title Report compared with Id 3, Title REPORT, with the same location and send
            ' type, gives equal.
            If (Me.Id <> wed.Id) OrElse (If(Me.Title, "").ToLower <> If(wed.Title, "").ToLower) OrElse (If(Me.Location, "").ToLower <> If(wed.Location, "").ToLower) OrElse (Me.SendType <> wed.SendType) Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Two Nothing sides give True, and a single Nothing side gives False.
        ''' </summary>
        Public Overloads Shared Operator =(item1 As WorkflowEmailDocument, item2 As WorkflowEmailDocument) As Boolean
            Return If(item1 Is Nothing, item2 Is Nothing, item1.Equals(item2))
        End Operator

        Public Overloads Shared Operator <>(item1 As WorkflowEmailDocument, item2 As WorkflowEmailDocument) As Boolean
            ' Defined through =, so both operators always agree, including on Nothing.
            Return Not (item1 = item2)
        End Operator

#End Region

    End Class
End Namespace
