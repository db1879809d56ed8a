Namespace Model.Archiving

    ''' <summary>
    ''' The document directions under the Danish names the archive texts use; each is the same
    ''' number as in Enums.DocumentDirection (ingoing 1, outgoing 2, internal 3).
    ''' </summary>
    Public Enum DocumentDirectionEnum
        Indgående = Enums.DocumentDirection.Ingoing
        Udgående = Enums.DocumentDirection.Outgoing
        Internt = Enums.DocumentDirection.Internal
    End Enum

End Namespace
