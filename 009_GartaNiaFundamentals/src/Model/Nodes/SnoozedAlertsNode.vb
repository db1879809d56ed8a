Namespace Model.Nodes
    ''' <summary>
    ''' Leaf node for snoozed alerts. It is set up the same way as the active and completed alert
    ''' nodes.
    ''' </summary>
    Public Class SnoozedAlertsNode
        Inherits NodeBase


         Friend Sub New(provider As Model.Provider)
            MyBase.New(provider)
            ' The node type must be set here, because Create sets only the display and expansion
            ' flags.
            Me.NodeType = Enums.NodeType.SnoozedAlerts
        End Sub

        ''' <summary>
        ''' Creates a new instance of the <see cref="SnoozedAlertsNode"/> class..
        ''' </summary>
        ''' <param name="provider">The provider to use.</param>
        ''' <returns>The newly created instance of <see cref="SnoozedAlertsNode"/>.</returns>
        ''' <exception cref="ArgumentNullException">An exception is thrown, if <paramref name="provider"/> is <c>Nothing</c>.</exception>
        ''' <remarks></remarks>
        Public Overloads Shared Function Create(provider As Model.Provider) As SnoozedAlertsNode
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim snoozedAlerts = New SnoozedAlertsNode(provider)
            ' Created as a leaf with the same flags as the other alert nodes, so all three behave
            ' alike in the tree.
            snoozedAlerts.HasChildren = False
            snoozedAlerts.IsOverrideExpanded = True
            snoozedAlerts.Expanded = False
            snoozedAlerts.Name = Label.GetLabel("@Alert_Snoozed")
            Return snoozedAlerts
        End Function

        Public Overrides ReadOnly Property Image As Enums.Images
            Get
                Return Enums.Images.GartaNiaNodeSnoozedAlerts
            End Get
        End Property
    End Class
End Namespace
