Namespace Model.Nodes
    ''' <summary>
    ''' Leaf node for completed alerts. Its label comes from the general "done" text, not from an
    ''' alert-specific label.
    ''' </summary>
    Public Class CompletedAlertsNode
        Inherits NodeBase

        Friend Sub New(provider As Model.Provider)
            MyBase.New(provider)
            ' The node type must be set here, because Create sets only the display and expansion
            ' flags.
            Me.NodeType = Enums.NodeType.CompletedAlerts
        End Sub

        ''' <summary>
        ''' Creates a new instance of the <see cref="CompletedAlertsNode"/> class..
        ''' </summary>
        ''' <param name="provider">The provider to use.</param>
        ''' <returns>The newly created instance of <see cref="CompletedAlertsNode"/>.</returns>
        ''' <exception cref="ArgumentNullException">An exception is thrown, if <paramref name="provider"/> is <c>Nothing</c>.</exception>
        ''' <remarks></remarks>
        Public Overloads Shared Function Create(provider As Model.Provider) As CompletedAlertsNode
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim completedAlerts = New CompletedAlertsNode(provider)
            ' Created as a leaf with the same flags as the active and snoozed alert nodes, so all
            ' three behave alike in the tree.
            completedAlerts.HasChildren = False
            completedAlerts.IsOverrideExpanded = True
            completedAlerts.Expanded = False
            completedAlerts.Name = Label.GetLabel("@General_Done")
            Return completedAlerts
        End Function

        Public Overrides ReadOnly Property Image As Enums.Images
            Get
                Return Enums.Images.GartaNiaNodeNoAlerts
            End Get
        End Property
    End Class
End Namespace
