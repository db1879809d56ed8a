' Agenda-image node whose only helper builds the virtual root for published agendas.
Namespace Model.Nodes
    Public Class AgendaPublishedNode

        Inherits NodeBase

        Friend Sub New(provider As Model.Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides ReadOnly Property Image As Enums.Images
            Get
                Return Enums.Images.Agenda
            End Get
        End Property

        ''' <summary>
        ''' Unlike AgendaNode.LoadTreeRoot, this root is forced to start collapsed through
        ''' IsOverrideExpanded and Expanded. Parent holds the Agenda virtual type value.
        ''' </summary>
        Public Overloads Shared Function LoadTreeRoot(provider As Model.Provider) As VirtualNode
            Dim root = New VirtualNode(provider, Enums.VirtualNodeType.AgendaPublished)
            root.Name = Label.GetLabel("@Agenda_PublishedNode")
            root.HasChildren = True
            root.IsOverrideExpanded = True
            root.Expanded = False
            root.Parent = CInt(Enums.VirtualNodeType.Agenda)
            Return root
        End Function

    End Class
End Namespace
