' The attachment types that a workflow activity can give the attachment it creates, by MIME subtype:
' 040's CreateAttachmentWithContentActivity dialog lists them. Written from that caller, only what it
' uses: the list, loaded from the server through the web-service provider, and each type's subtype.
' AttachmentType is also the name of an enum of Fundamentals.Enums, which the dialog and the Office
' add-in import beside Fundamentals.Model; so the class stands in Model.Workflow, and the providers
' hold it as WorkflowAttachmentType.

Namespace Model.Workflow

    Public Class AttachmentType
        Inherits GartaNiaObject

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>The MIME subtype of the attachments of this type, as the dialog lists it.</summary>
        Public Property MimeSubType As String

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As AttachmentType
            Dim item As New AttachmentType(provider)
            item.MimeSubType = GetString(currentElement, "mimeSubType")
            Return item
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of AttachmentType)
            Return provider.WorkflowAttachmentType.LoadAll()
        End Function

    End Class

End Namespace

Namespace Model.Providers

    Public MustInherit Class WorkflowAttachmentType
        Inherits ProviderBase(Of Model.Workflow.AttachmentType)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Workflow.AttachmentType
            Return Model.Workflow.AttachmentType.FromXml(Provider, currentElement)
        End Function

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.Workflow.AttachmentType)

    End Class

End Namespace

Namespace Model.Providers.WebService

    Public Class WorkflowAttachmentType
        Inherits Model.Providers.WorkflowAttachmentType

        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>A null reply gives Nothing, as the other LoadAll calls of this provider.</summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Workflow.AttachmentType)
            Dim response As Provider.Response = DirectCast(Provider, WebService.Provider).Execute(Enums.Job.AttachmentType_LoadAll, New Provider.Request())
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.Workflow.AttachmentType).FromXmlString(Me, response.ToString())
        End Function

    End Class

    Partial Public Class Provider
        Private _WorkflowAttachmentType As Providers.WorkflowAttachmentType

        Public Overrides ReadOnly Property WorkflowAttachmentType As Providers.WorkflowAttachmentType
            Get
                If _WorkflowAttachmentType Is Nothing Then _WorkflowAttachmentType = New WorkflowAttachmentType(Me)
                Return _WorkflowAttachmentType
            End Get
        End Property
    End Class

End Namespace

Namespace Model

    Partial Public MustInherit Class Provider
        ''' <summary>
        ''' The attachment types of workflow activities: only the web-service provider serves them; the
        ''' others throw, as the offline provider does for the parts it does not serve.
        ''' </summary>
        Public Overridable ReadOnly Property WorkflowAttachmentType As Providers.WorkflowAttachmentType
            Get
                Throw New NotImplementedException
            End Get
        End Property
    End Class

End Namespace
