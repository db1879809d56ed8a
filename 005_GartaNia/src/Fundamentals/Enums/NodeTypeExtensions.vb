' Extension that swaps File and FileFolder so that sorting by node type reverses their order;
' every other node type is returned unchanged.
Imports GartaNia.Fundamentals.Enums

Namespace Fundamentals.Enums
Public Module NodeTypeExtensions

    <System.Runtime.CompilerServices.Extension()>
    Public Function CorrectedNodeTypeForSorting(nodeType As NodeType) As NodeType
        Select Case nodeType
            Case NodeType.File
                Return NodeType.FileFolder


            Case NodeType.FileFolder
                Return NodeType.File

        End Select

        Return nodeType
    End Function
End Module
End Namespace
