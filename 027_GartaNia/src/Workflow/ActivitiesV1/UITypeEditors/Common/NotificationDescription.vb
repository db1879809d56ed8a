' Captures the date rule of an EmailNotification (date type, date field name and day count)
' together with a due date, its id, and the record and table it belongs to, and round-trips all of
' it through XML text. Only the date rule comes from the notification; DueDate, DueDateId,
' RecordId and TableId stay zero until the caller sets them.
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Fundamentals.Enums
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports System.Runtime.CompilerServices

Namespace Workflow.ActivitiesV1.UITypeEditors.Common
    ''' <summary>
    ''' Object model for email notifications
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable(), XmlRoot("NotificationDescription")> _
    Public Class NotificationDescription : Implements ICloneable


        <XmlElementAttribute("NotificationDateType")> _
        Public Property NotificationDateType() As NotificationDateType
        <XmlElementAttribute("DateFieldName")> _
        Public Property DateFieldName() As String
        <XmlElementAttribute("Days")> _
        Public Property Days() As Integer
        <XmlElementAttribute("DueDate")> _
        Public Property DueDate() As Double
        <XmlElementAttribute("DueDateId")> _
        Public Property DueDateId() As Integer
        <XmlElementAttribute("RecordId")> _
        Public Property RecordId() As Integer
        <XmlElementAttribute("TableId")> _
        Public Property TableId() As Integer

        ''' <summary>
        ''' Being private, this constructor makes outside code start from an EmailNotification;
        ''' FromXMLString can still call it for empty input.
        ''' </summary>
        Private Sub New()
        End Sub
        ''' <summary>
        ''' Passing Nothing throws NullReferenceException on the first property read.
        ''' </summary>
        Public Sub New(notification As EmailNotification)
            Me.New()
            Me.NotificationDateType = notification.NotificationDateType
            Me.DateFieldName = notification.DateFieldName
            Me.Days = notification.Days
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Throw New System.Exception("Clone method is not implemented yet for EmailNotification")
        End Function

        Public Overrides Function ToString() As String
            Return "Do your way"
        End Function


        Public Function ToXMLString() As String
            Dim sw As StringWriter
            Dim xMLBuilder As New StringBuilder()

            Dim xs As XmlSerializer
            sw = New StringWriter(xMLBuilder)
            xs = New XmlSerializer(Me.GetType())
            xs.Serialize(sw, Me)
            sw.Close()


            Return xMLBuilder.ToString()
        End Function

        ''' <summary>
        ''' Null or empty text yields a blank instance whose fields are all zero or Nothing;
        ''' malformed XML makes Deserialize throw InvalidOperationException.
        ''' </summary>
        Public Shared Function FromXMLString(ByVal notificationDescriptionString As String) As NotificationDescription
            If String.IsNullOrEmpty(notificationDescriptionString) Then
                Return New NotificationDescription
            Else
                Dim xs As XmlSerializer
                Dim sr As StringReader
                xs = New XmlSerializer(GetType(NotificationDescription))
                sr = New StringReader(notificationDescriptionString)
                Return CType(xs.Deserialize(sr), NotificationDescription)
            End If
        End Function

        ''' <summary>
        ''' Always returns True, unlike EmailNotification.IsSet, so it tells the caller nothing
        ''' about the contents.
        ''' </summary>
        Public Function IsSet() As Boolean
            Return True
        End Function
    End Class
End Namespace
