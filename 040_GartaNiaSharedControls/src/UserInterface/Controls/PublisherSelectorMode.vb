Namespace UserInterface.Controls
    ''' <summary>
    ''' What a PublisherSelector picks, and so which publisher types its type list offers.
    ''' MailRecipients (the default) offers the caller's AllowedTypes or every type.
    ''' </summary>
    Public Enum PublisherSelectorMode
        MailRecipients = 0
        Publisher = 1
        DocumentFromTemplateCreator = 2
        AttachmentCreator = 3
    End Enum

    Partial Public Class PublisherSelector
        ''' <summary>
        ''' The types a mode allows. An empty array keeps the caller's AllowedTypes (or all types).
        ''' A publisher (task receiver) is a person or a group, never a bare e-mail address; the
        ''' creator of a document or attachment is one person.
        ''' </summary>
        Private Shared Function GetAllowedTypesByPublisherSelectorMode(mode As PublisherSelectorMode) As Fundamentals.Enums.Workflow.PublisherType()
            Select Case mode
                Case PublisherSelectorMode.Publisher
                    Return {Fundamentals.Enums.Workflow.PublisherType.SpecificPerson, Fundamentals.Enums.Workflow.PublisherType.ModelWorkflowRole, Fundamentals.Enums.Workflow.PublisherType.Initiator, Fundamentals.Enums.Workflow.PublisherType.InitiatorSupervisor,
                            Fundamentals.Enums.Workflow.PublisherType.PreviousWorkflowInitiator, Fundamentals.Enums.Workflow.PublisherType.SupervisorOfPreviousWorkflowInitiator, Fundamentals.Enums.Workflow.PublisherType.Previous,
                            Fundamentals.Enums.Workflow.PublisherType.PreviousWorkflowReciever, Fundamentals.Enums.Workflow.PublisherType.PreviousWorkflowRecieverFromIgnoreInitiators,
                            Fundamentals.Enums.Workflow.PublisherType.ModelWorkflowField, Fundamentals.Enums.Workflow.PublisherType.SpecificGroup, Fundamentals.Enums.Workflow.PublisherType.ModelWorkflowRoleGroup}
                Case PublisherSelectorMode.DocumentFromTemplateCreator, PublisherSelectorMode.AttachmentCreator
                    Return {Fundamentals.Enums.Workflow.PublisherType.SpecificPerson, Fundamentals.Enums.Workflow.PublisherType.ModelWorkflowRole, Fundamentals.Enums.Workflow.PublisherType.Initiator, Fundamentals.Enums.Workflow.PublisherType.InitiatorSupervisor,
                            Fundamentals.Enums.Workflow.PublisherType.PreviousWorkflowInitiator, Fundamentals.Enums.Workflow.PublisherType.SupervisorOfPreviousWorkflowInitiator, Fundamentals.Enums.Workflow.PublisherType.Previous,
                            Fundamentals.Enums.Workflow.PublisherType.PreviousWorkflowReciever, Fundamentals.Enums.Workflow.PublisherType.PreviousWorkflowRecieverFromIgnoreInitiators,
                            Fundamentals.Enums.Workflow.PublisherType.ModelWorkflowField}
                Case Else
                    Return New Fundamentals.Enums.Workflow.PublisherType() {}
            End Select
        End Function
    End Class
End Namespace
