Namespace Model.Nodes
    ''' <summary>
    ''' Alerts Node
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ActiveAlertsNode
        Inherits NodeBase

        ''' <summary>
        ''' The constructor sets ShowOnlyPinnedAlerts explicitly, so every new node starts showing
        ''' all alerts.
        ''' </summary>
        Friend Sub New(provider As Model.Provider)
            MyBase.New(provider)
            Me._ShowOnlyPinnedAlerts = False
            ' The node type is NewAlerts even though the class is named ActiveAlertsNode. Code
            ' that matches on NodeType must use NewAlerts.
            Me.NodeType = Enums.NodeType.NewAlerts
        End Sub

        ''' <summary>
        ''' Creates a new instance of the <see cref="ActiveAlertsNode"/> class..
        ''' </summary>
        ''' <param name="provider">The provider to use.</param>
        ''' <returns>The newly created instance of <see cref="ActiveAlertsNode"/>.</returns>
        ''' <exception cref="ArgumentNullException">An exception is thrown, if <paramref name="provider"/> is <c>Nothing</c>.</exception>
        ''' <remarks></remarks>
        Public Overloads Shared Function Create(provider As Model.Provider) As ActiveAlertsNode
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim activeAlerts As New ActiveAlertsNode(provider)
            ' The alert list nodes are created as leaves: HasChildren is False, and expansion is
            ' set through IsOverrideExpanded with Expanded False.
            activeAlerts.HasChildren = False
            activeAlerts.IsOverrideExpanded = True
            activeAlerts.Expanded = False
            activeAlerts.Name = Label.GetLabel("@Alert_Alerts")
            Return activeAlerts
        End Function

        Public Property ShowOnlyPinnedAlerts As Boolean

        ''' <summary>
        ''' Filter icon that reflects ShowOnlyPinnedAlerts. It uses the enabled variant only while
        ''' the flag is True.
        ''' </summary>
        ReadOnly Property ShowOnlyPinnedAlertsImage As Enums.Images
            Get
                If ShowOnlyPinnedAlerts Then
                    Return Enums.Images.GartaNiaNodeFilterPinAlertsEnabledBlack
                Else
                    Return Enums.Images.GartaNiaNodeFilterPinAlertsBlack
                End If
            End Get
        End Property
        Public Overrides ReadOnly Property Image As Enums.Images
            Get
                Return Enums.Images.GartaNiaNodeAlerts
            End Get
        End Property
    End Class
End Namespace
