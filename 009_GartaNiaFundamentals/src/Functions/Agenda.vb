Namespace Functions

    ''' <summary>
    ''' Agenda helpers the database provider calls. Written from its caller, the loader of a
    ''' meeting's agenda items.
    ''' </summary>
    Public NotInheritable Class Agenda

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The kind of agenda items a node of the agenda tree lists: the appendix node lists the
        ''' appendices; a meeting, its agenda template and the other meeting nodes list them all.
        ''' </summary>
        Public Shared Function GetAgendaItemTypeByNodeType(ByVal nodeType As Enums.NodeType) As Enums.AgendaItemType
            Select Case nodeType
                Case Enums.NodeType.AgendaAppendix
                    Return Enums.AgendaItemType.Appendix
                Case Else
                    Return Enums.AgendaItemType.All
            End Select
        End Function

    End Class

End Namespace
