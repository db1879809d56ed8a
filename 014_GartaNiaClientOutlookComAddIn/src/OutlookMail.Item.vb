' The members of OutlookMail that its base class (Common.ImportOutlookMessages.Mail) requires and its
' own code calls, which the first commit lacks: the dates, the item kind and saving or closing the
' Outlook item it wraps. They read and call the item late-bound, as the rest of the class does.

Partial Public Class OutlookMail

    ''' <summary>The sent date of the item; Date.MinValue when the item has none.</summary>
    Public Overrides ReadOnly Property SentOn As Date
        Get
            Return GetDateProperty("SentOn")
        End Get
    End Property

    ''' <summary>The received date of the item; Date.MinValue when the item has none.</summary>
    Public Overrides ReadOnly Property ReceivedTime As Date
        Get
            Return GetDateProperty("ReceivedTime")
        End Get
    End Property

    ''' <summary>The creation date of the item; Date.MinValue when the item has none.</summary>
    Public ReadOnly Property CreationTime As Date
        Get
            Return GetDateProperty("CreationTime")
        End Get
    End Property

    ''' <summary>
    ''' Outlook stores "no date" as 1 January 4501, as for ReceivedTimeIsFilled: only dates strictly
    ''' between Date.MinValue and that value count as filled.
    ''' </summary>
    Public ReadOnly Property SentOnDateIsFilled As Boolean
        Get
            Dim minDate As Date = New Date(4501, 1, 1, 0, 0, 0)
            Return (SentOn > Date.MinValue AndAlso SentOn < minDate)
        End Get
    End Property

    ''' <summary>Outlook's olMSG save format: an Outlook message file (.msg).</summary>
    Private Const OL_MSG As Integer = 3

    ''' <summary>Saves the item as an Outlook message file (.msg) at path.</summary>
    Public Overrides Sub SaveAs(ByVal path As String)
        Email.SaveAs(path, OL_MSG)
    End Sub

    ''' <summary>Saves the item in its Outlook folder.</summary>
    Public Overrides Sub Save()
        Email.Save()
    End Sub

    ''' <summary>Closes the inspector of the item, saving or discarding changes as saveMode says.</summary>
    Public Overrides Sub Close(ByVal saveMode As Outlook.OlInspectorClose)
        Email.Close(saveMode)
    End Sub

    ''' <summary>The kind of an Outlook item, told by its interface; Unknown for any other object.</summary>
    Private Shared Function GetItemKind(ByVal item As Object) As Fundamentals.Enums.OutlookItemKind
        If TypeOf item Is Outlook.MailItem Then Return Fundamentals.Enums.OutlookItemKind.Mail
        If TypeOf item Is Outlook.AppointmentItem Then Return Fundamentals.Enums.OutlookItemKind.Appointment
        If TypeOf item Is Outlook.MeetingItem Then Return Fundamentals.Enums.OutlookItemKind.Meeting
        If TypeOf item Is Outlook.TaskItem Then Return Fundamentals.Enums.OutlookItemKind.Task
        If TypeOf item Is Outlook.PostItem Then Return Fundamentals.Enums.OutlookItemKind.Post
        If TypeOf item Is Outlook.ReportItem Then Return Fundamentals.Enums.OutlookItemKind.Report
        Return Fundamentals.Enums.OutlookItemKind.Unknown
    End Function

    Private Function GetDateProperty(ByVal propertyName As String) As Date
        Dim value As Object = GetEmailProperty(propertyName)
        If TypeOf value Is Date Then
            Return CDate(value)
        End If
        Return Date.MinValue
    End Function

End Class
