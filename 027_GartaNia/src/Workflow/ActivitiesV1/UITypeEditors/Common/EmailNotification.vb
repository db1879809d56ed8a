' Holds the settings of one email notification: subject, body, format flag, recipient list,
' sender, and a date rule made of date type, date field name and day count. Both
' DataContractSerializer and XmlSerializer can persist it, and Description attributes give text
' for a property grid. EmailNotification.Clone builds an independent copy by cloning the recipient
' list and the sender, and EmailNotificationList.Clone repeats that for each item. The list
' round-trips through XML text with ToXMLString and FromXMLString, and IsSet decides whether a
' notification has anyone to send to.
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Fundamentals.Enums
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Xml.Serialization

Namespace Workflow.ActivitiesV1.UITypeEditors.Common
    ''' <summary>
    ''' Object model for email notifications
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable(), DataContractAttribute, XmlRootAttribute("EmailNotification")> _
    Public Class EmailNotification : Implements ICloneable

        <DataMemberAttribute(), _
            DescriptionAttribute("Subject of email notification sent to users"), _
            XmlElementAttribute("Subject")> _
        Public Property Subject() As String

        ''' <summary>
        ''' Body keeps its value in the explicit _EmailBody field rather than an auto-property
        ''' backing field; both serializers still reach it through this public property.
        ''' </summary>
        <DataMemberAttribute(), _
            DescriptionAttribute("Body of email notification sent to users"), _
            XmlElementAttribute("Body")> _
        Public Property Body() As String
            Get
                Return Me._EmailBody
            End Get
            Set(ByVal value As String)
                Me._EmailBody = value
            End Set
        End Property

        Private _EmailBody As String
        <DataMemberAttribute(), _
            DescriptionAttribute("Used to  define whether email type is Text or HTML"), _
            XmlElementAttribute("IsBodyHtml")> _
        Public Property IsBodyHtml() As Boolean = False

        <DataMemberAttribute(), _
            DescriptionAttribute("Used to  define whether dno attach should be created for this email"), _
            XmlElementAttribute("AttachDnoLink")> _
        Public Property AttachDnoLink() As Boolean

        <DataMemberAttribute(), _
            DescriptionAttribute("Used to  define whether dno attach to the created object should be created for this email"), _
            XmlElementAttribute("AttachDnoLinkToCreatedObject")> _
        Public Property AttachDnoLinkToCreatedObject() As Boolean

        <DataMemberAttribute()> _
        <XmlElementAttribute("EmailRecipients")> _
        Public Property EmailRecipients() As PublisherInformationList

        <DataMemberAttribute()> _
        <XmlElementAttribute("NotificationDateType")> _
        Public Property NotificationDateType() As NotificationDateType
        <DataMemberAttribute()> _
        <XmlElementAttribute("DateFieldName")> _
        Public Property DateFieldName() As String
        <DataMemberAttribute()> _
        <XmlElementAttribute("Days")> _
        Public Property Days() As Integer

        ''' <summary>
        ''' The getter does not return Nothing. A missing sender, including one set to Nothing, is
        ''' replaced on first read by a new PublisherInformation of type SenderUser with no
        ''' identifier, display name or culture.
        ''' </summary>
        <DataMemberAttribute()> _
        <XmlElementAttribute("EmailSender")> _
        Public Property EmailSender() As PublisherInformation
            Get
                If _EmailSender Is Nothing Then
                    _EmailSender = New PublisherInformation(PublisherType.SenderUser, Nothing, Nothing, Nothing)
                End If
                Return _EmailSender
            End Get
            Set(ByVal value As PublisherInformation)
                _EmailSender = value
            End Set
        End Property
        Private _EmailSender As PublisherInformation

        ''' <summary>
        ''' Builds a new instance and copies each setting into it. The result is assigned to the
        ''' function name before the copying starts, so clearing oSource at the end does not affect
        ''' what is returned.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim oSource As New EmailNotification
            With oSource
                Clone = oSource
                .AttachDnoLink = AttachDnoLink
                .AttachDnoLinkToCreatedObject = AttachDnoLinkToCreatedObject
                .Body = Body
                .DateFieldName = DateFieldName
                .Days = Days
                ' A null recipient list stays null in the copy; otherwise the list is cloned, so
                ' edits to the copy's recipients do not reach the source.
                If EmailRecipients IsNot Nothing Then
                    .EmailRecipients = CType(EmailRecipients.Clone, PublisherInformationList)
                End If
                .IsBodyHtml = IsBodyHtml
                .NotificationDateType = NotificationDateType
                .Subject = Subject
                ' Reading EmailSender here creates a default sender on the source if it had none,
                ' so this call never meets a null sender.
                .EmailSender = CType(EmailSender.Clone, PublisherInformation)
            End With
            oSource = Nothing
        End Function

        Public Overrides Function ToString() As String
            Return "Do your way"
        End Function

        ''' <summary>
        ''' True only when a recipient list exists and holds at least one entry; a null list and an
        ''' empty list both give False.
        ''' </summary>
        Public Function IsSet() As Boolean
            If EmailRecipients IsNot Nothing AndAlso EmailRecipients.Count > 0 Then
                Return True
            End If
            Return False
        End Function
    End Class

    <Serializable()> _
    Public Class EmailNotificationList
        Inherits List(Of EmailNotification)
        Implements ICloneable

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Serializes with the runtime type, so the root element follows the instance's actual
        ''' class. The StringWriter writes straight into xMLBuilder, whose text is returned.
        ''' </summary>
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
        ''' Null or empty input yields a new empty list rather than Nothing; malformed XML makes
        ''' Deserialize throw InvalidOperationException.
        ''' </summary>
        Public Shared Function FromXMLString(ByVal emailNotificationListString As String) As EmailNotificationList
            If String.IsNullOrEmpty(emailNotificationListString) Then
                Return New EmailNotificationList
            Else
                Dim xs As System.Xml.Serialization.XmlSerializer
                Dim sr As System.IO.StringReader
                xs = New System.Xml.Serialization.XmlSerializer(GetType(EmailNotificationList))
                sr = New System.IO.StringReader(emailNotificationListString)
                Return CType(xs.Deserialize(sr), EmailNotificationList)
            End If
        End Function


        ''' <summary>
        ''' Deep copy: each item is cloned through EmailNotification.Clone, so a Nothing entry in
        ''' the list raises NullReferenceException here.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim oRet As New EmailNotificationList
            Dim emailNotificationItem As EmailNotification
            For Each emailNotificationItem In Me
                oRet.Add(CType(emailNotificationItem.Clone, EmailNotification))
            Next
            Return oRet
        End Function
    End Class
End Namespace
