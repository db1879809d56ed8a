Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Serialization
Imports GartaNia.Framework.Diagnostics.Log
Imports GartaNia.Fundamentals.Utilities.Exceptions
Imports GartaNia.Fundamentals.Enums

Namespace Workflow
    ''' <summary>
    ''' The item which keeps information about single start of specific workflow.
    ''' </summary>
    <Serializable()>
    <DataContract>
    Public Class WorkflowStartItem

#Region "Constructors"
        ''' <summary>
        ''' Creates an empty instance.
        ''' </summary>
        Public Sub New()

            ' Do nothing.
        End Sub
#End Region

#Region "Public Properties"
        ''' <summary>
        ''' The Id of workflow to be started / restarted
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataMember>
        Public Property WorkflowId As Integer

        ''' <summary>
        ''' The Id of startup form assigned to current start workflow row(in structure workflow startup form)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataMember>
        Public Property StartUpFormId As Integer

        ''' <summary>
        ''' The TableId of object which will be the base object of started worklfow.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataMember>
        Public Property TableId As Fundamentals.Enums.TableId

        ''' <summary>
        ''' The type of object which will be the base object of started worklfow.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NodeType As NodeType
            Get
                ' This is read-only and derived from TableId on every read, so it is never
                ' serialized and always follows TableId.
                Return Converting.TableIdToNodeType(TableId)
            End Get
        End Property

        ''' <summary>
        ''' The id of the object which will be the base object of started worklfow.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataMember>
        Public Property RecordId As Integer
        <DataMember>
        Public Property WorkflowStartId As Integer

        <DataMember>
        Public Property LastError As String

        <DataMember>
        Public Property StartedBy As Integer

        ''' <summary>
        ''' Max length of StartEdBy_Name property.
        ''' </summary>
        Public Const StartedBy_NameMaxLength As Integer = 50
        ''' <summary>
        ''' The setter does not shorten values to StartedBy_NameMaxLength (50).
        ''' </summary>
        <DataMember>
        Public Property StartedBy_Name As String
#End Region

#Region "Privates"
        ''' <summary>
        ''' Shared and created on first use. NewLineHandling.None writes newlines as given.
        ''' CheckCharacters False writes characters that are invalid in XML instead of throwing.
        ''' </summary>
        Private Shared _SerializationXmlWriterSettings As XmlWriterSettings

        Private Shared ReadOnly Property SerializationXmlWriterSettings As XmlWriterSettings
            Get
                If _SerializationXmlWriterSettings Is Nothing Then

                    Dim settings As New XmlWriterSettings()

                    settings.NewLineHandling = NewLineHandling.None
                    settings.CheckCharacters = False
                    _SerializationXmlWriterSettings = settings
                End If

                Return _SerializationXmlWriterSettings
            End Get
        End Property
#End Region

    End Class

End Namespace
