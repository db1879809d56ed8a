' Turns workflow enum values into display text by matching each value in a Select Case and
' fetching a localized label through GartaNia.Fundamentals.Label.GetLabel with a fixed
' "@"-prefixed key. The four overloads share no state and call each other nowhere, so the compiler
' picks one purely by the argument's enum type. The PublisherType, NotificationDateType and
' GartaniaEmailAttachmentType versions throw on an unmatched value, while the WorkflowStatus
' version returns an empty string. Adding a label means adding a Case and making sure the key
' exists in the label store.
Imports GartaNia.Fundamentals

Namespace Common
''' <summary>
''' Maps workflow enum values to display labels looked up by label key.
''' </summary>
Public Class EnumValueToLabel


#Region "Workflow"

    ''' <summary>
    ''' Every PublisherType value needs a case here. An unlisted value throws
    ''' NotImplementedException instead of returning an empty label, so adding an enum member
    ''' requires adding a case.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal documentPublisherType As Enums.Workflow.PublisherType) As String
        ' Each Case returns at once, so there is no fall-through, and the order of the Cases has
        ' no effect on the result.
        Select Case documentPublisherType
            Case Enums.Workflow.PublisherType.None
                ' None still gets a real label rather than an empty string, so a list built from
                ' every member shows readable text for it too.
                Return GartaNia.Fundamentals.Label.GetLabel("@custom_none")

            Case Enums.Workflow.PublisherType.HardcodedUserFromDB
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_HardcodedUserFromDB")

            Case Enums.Workflow.PublisherType.HardcodedUserManager
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_HardcodedUserManager")

            Case Enums.Workflow.PublisherType.WorkflowStarter
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_WorkflowStarter")

            Case Enums.Workflow.PublisherType.WorkflowStarterManager
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_WorkflowStarterManager")

            Case Enums.Workflow.PublisherType.MetaformUserPickerValue
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_MetaformUserPickerValue")

            Case Enums.Workflow.PublisherType.MataformUserPickerValueManager
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_MataformUserPickerValueManager")

            Case Enums.Workflow.PublisherType.UsersUnderUserGroup
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_UsersUnderUserGroup")

            Case Enums.Workflow.PublisherType.ContactFromContactPicker
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_ContactFromContactPicker")

            Case Enums.Workflow.PublisherType.HardcodedEmail
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_HardcodedEmail")
            ' ObjectCreator and ObjectLastEditor follow the usual pattern, where the key is
            ' "@Workflow_" plus the member name as it stands.
            Case Enums.Workflow.PublisherType.ObjectCreator
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_ObjectCreator")

            Case Enums.Workflow.PublisherType.ObjectLastEditor
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_ObjectLastEditor")
            ' UserGroupMembers reuses the user groups label instead of a Workflow_ key.
            Case Enums.Workflow.PublisherType.UserGroupMembers
                Return GartaNia.Fundamentals.Label.GetLabel("@Users_UserGroups")
            Case Enums.Workflow.PublisherType.UserGroupMetafieldValue
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_UserGroupMetafieldValue")
            ' DefaultApprover shows the general default-from-setting label.
            Case Enums.Workflow.PublisherType.DefaultApprover
                Return GartaNia.Fundamentals.Label.GetLabel("@General_DefaultFromSetting")
            ' This also catches integers cast to the enum that match no named member. For such a
            ' value ToString gives the number, so CType(99, PublisherType) would produce a message
            ' naming 99.
            Case Else
                Throw New NotImplementedException(String.Format("Label for {0} enum value is not iimplemented yet", documentPublisherType.ToString))
        End Select
    End Function

    ''' <summary>
    ''' Same rule as above: an unlisted NotificationDateType throws NotImplementedException.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal whenToNotify As Enums.Workflow.NotificationDateType) As String
        Select Case whenToNotify
            Case Enums.Workflow.NotificationDateType.RightAfterTaskCreated
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_RightAfterTaskCreated")

            ' The XdaysAfterDate, XdaysBeforeDate, XDaysAfterTask and XdaysBeforeDueDate labels
            ' describe only the kind of timing; the day count is not an input here, so callers
            ' must combine it with the label themselves.
            Case Enums.Workflow.NotificationDateType.XdaysAfterDate
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_XdaysAfterDate")

            Case Enums.Workflow.NotificationDateType.XdaysBeforeDate
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_XdaysBeforeDate")

            Case Enums.Workflow.NotificationDateType.XDaysAfterTask
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_XDaysAfterTask")

            Case Enums.Workflow.NotificationDateType.XdaysBeforeDueDate
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_XdaysBeforeDueDate")
            ' Same guard as the PublisherType overload, and the message also carries the member
            ' name or raw number.
            Case Else
                Throw New NotImplementedException(String.Format("Label for {0} enum value is not iimplemented yet", whenToNotify.ToString))
        End Select
    End Function

    ''' <summary>
    ''' Same rule as above: an unlisted attachment type throws NotImplementedException.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal whatToSend As Enums.Workflow.GartaniaEmailAttachmentType) As String
        Select Case whatToSend
            Case Enums.Workflow.GartaniaEmailAttachmentType.Document
                ' Document and PdfDocument read General_ keys while Shortcut reads a Workflow_
                ' key. Editing those general labels also changes what this list shows.
                Return GartaNia.Fundamentals.Label.GetLabel("@General_Document")

            Case Enums.Workflow.GartaniaEmailAttachmentType.Shortcut
                Return GartaNia.Fundamentals.Label.GetLabel("@Workflow_Shortcut")

            Case Enums.Workflow.GartaniaEmailAttachmentType.PdfDocument
                Return GartaNia.Fundamentals.Label.GetLabel("@General_PDFDocument")
            Case Else
                Throw New NotImplementedException(String.Format("Label for {0} enum value is not iimplemented yet", whatToSend.ToString))
        End Select
    End Function


    ''' <summary>
    ''' Unlike the other overloads, an unlisted WorkflowStatus returns String.Empty instead of
    ''' throwing. All five WorkflowStatus members are handled, so an empty result only comes from a
    ''' value outside the enum.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal type As System.Workflow.Runtime.WorkflowStatus) As String
        ' This starts as String.Empty so that a value matching no Case falls through to the return
        ' below unchanged.
        Dim returnTypeString As String = String.Empty

        ' This Select has no Case Else, so an unknown status never throws; callers should treat an
        ' empty result as "no label".
        Select Case type
            Case System.Workflow.Runtime.WorkflowStatus.Created
                ' The status labels come from several areas (Document_, General_, FileStatus_), so
                ' their wording is shared with other screens that use the same keys.
                returnTypeString = GartaNia.Fundamentals.Label.GetLabel("@Document_Created")
            Case System.Workflow.Runtime.WorkflowStatus.Completed
                returnTypeString = GartaNia.Fundamentals.Label.GetLabel("@General_TaskCompleted")
            Case System.Workflow.Runtime.WorkflowStatus.Running
                returnTypeString = GartaNia.Fundamentals.Label.GetLabel("@General_Running")
            Case System.Workflow.Runtime.WorkflowStatus.Suspended
                returnTypeString = GartaNia.Fundamentals.Label.GetLabel("@FileStatus_Suspended")
            Case System.Workflow.Runtime.WorkflowStatus.Terminated
                returnTypeString = GartaNia.Fundamentals.Label.GetLabel("@General_Terminated")
        End Select

        ' The single exit returns either the fetched label or the initial empty string.
        Return returnTypeString
    End Function

#End Region
End Class
End Namespace
