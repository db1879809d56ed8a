' The item and delegate types of the e-mail import wizard that its pieces use and none of them
' holds, written from their callers in ImportEMail.AttachmentsGrid.vb and ImportEMail.BeforeArchive.vb.

Partial Public Class ImportEMail

    ''' <summary>
    ''' An entry of the attachment grid's document type combo: shows the type's name and carries
    ''' the type itself in Tag (GetDocTypeIdFromGrid reads the type from the cell's Tag).
    ''' </summary>
    Public Class DocTypeComboBoxItem
        Public Sub New(documentType As Global.GartaNia.Fundamentals.Model.DocumentType)
            Me.Tag = documentType
        End Sub

        Public ReadOnly Property Tag As Global.GartaNia.Fundamentals.Model.DocumentType

        Public ReadOnly Property Text As String
            Get
                Return If(Tag Is Nothing, String.Empty, Tag.Name)
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>
    ''' An entry of the attachment grid's action combo: shows the action's label and carries the
    ''' action in Tag.
    ''' </summary>
    Public Class AttachmentActionTypeComboBoxItem
        Public Sub New(actionType As OutlookDocumentAttachmentClass.AttachmentActionType)
            Me.Tag = actionType
        End Sub

        Public ReadOnly Property Tag As OutlookDocumentAttachmentClass.AttachmentActionType

        Public ReadOnly Property Text As String
            Get
                Return Client.Label.GetLabel("@Outlook_AttachmentAction_" & Tag.ToString())
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>Shows the tooltip of the attachment in the given grid row (on the UI thread).</summary>
    Private Delegate Sub ShowToolTipDelegate(row As Integer)

    ''' <summary>Fills the location tree for the recipients (on the tree's UI thread).</summary>
    Private Delegate Sub FillOutlookAddInTreeDelegate(recipients As String, parentId As Integer, parentType As Fundamentals.Enums.NodeType, dailyMailAllowed As Boolean)

End Class
