' Points at one stored item through a table id, a record id and an attachment type, marked as a
' DataContract for serialization. ToXmlString turns a whole list into one XML string with
' DataContractSerializer, and FromXmlString reads such a string back. An empty result on one side
' maps to an empty input on the other: "" becomes an empty list.
Imports System.Text
Imports System.Xml
Imports System.Runtime.Serialization
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Workflow

Namespace Model.Workflow
  'DataContract for Serialization
  <DataContract>
  Public Class EmailAttachment

#Region "Variables"


#End Region


    Sub New()
      ' A new instance starts at TableId.UNKNOWN rather than the enum's zero value.
      _TableId = TableId.UNKNOWN
    End Sub

    Sub New(ByVal attachmentType As GartaniaEmailAttachmentType, tableId As TableId, recordId As Integer)
      ' Runs the parameterless constructor first, then overwrites all three properties with the
      ' arguments.
      Me.New()
      Me.AttachmentType = attachmentType
      Me.TableId = tableId
      Me.RecordId = recordId
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Specifies to which GartaNia Database table or object the record ID refers (i.e. Document, Task, Incident report)
    ''' </summary>
    <DataMember>
    Public Property TableId As TableId

    ''' <summary>
    ''' The Record ID of the specifed item
    ''' </summary>
    <DataMember>
    Public Property RecordId As Integer

    ''' <summary>
    ''' The type of the specified GartaNia Item
    ''' </summary>
    <DataMember>
    Public Property AttachmentType As GartaniaEmailAttachmentType

#End Region

    Private Shared _SerializationXmlWriterSettings As XmlWriterSettings
    Private Shared ReadOnly Property SerializationXmlWriterSettings() As XmlWriterSettings
      Get
        ' The settings are built once and shared. They turn off newline handling and character
        ' checking, so characters that are invalid in XML are written instead of raising an error.
        If _SerializationXmlWriterSettings Is Nothing Then
          Dim settings As New XmlWriterSettings()
          settings.NewLineHandling = NewLineHandling.None
          settings.CheckCharacters = False
          _SerializationXmlWriterSettings = settings
        End If
        Return _SerializationXmlWriterSettings
      End Get
    End Property

    Public Shared Function ToXmlString(ByVal emailAttachments As List(Of EmailAttachment)) As String

      ' A list that is Nothing, or whose first element is Nothing, yields "".
      If emailAttachments Is Nothing OrElse emailAttachments.FirstOrDefault() Is Nothing Then
        Return ""
      End If

      Dim sb = New StringBuilder
      Dim writer As XmlWriter = XmlWriter.Create(sb, SerializationXmlWriterSettings)

      Dim ser As New DataContractSerializer(GetType(List(Of EmailAttachment)))
      ser.WriteObject(writer, emailAttachments)
      ' Closing flushes the writer, so sb holds the complete XML before it is read.
      writer.Close()

      Return sb.ToString()

    End Function

    Public Shared Function FromXmlString(ByVal xmlString As String) As List(Of EmailAttachment)

      If String.IsNullOrEmpty(xmlString) Then
        Return New List(Of EmailAttachment)
      End If

      Dim ser As New DataContractSerializer(GetType(List(Of EmailAttachment)))
      ' DTD processing is prohibited for the incoming string.
      Dim reader As XmlReader = New XmlTextReader(New System.IO.StringReader(xmlString)) With {.DtdProcessing = DtdProcessing.Prohibit}

      Dim ea As List(Of EmailAttachment) = DirectCast(ser.ReadObject(reader), List(Of EmailAttachment))

      Return ea

    End Function

  End Class


End Namespace
