#Region "Enums"

Public Enum MoveRejectReason
    ''' <summary>
    ''' CanMove is -1, so every rejection reason is zero or above.
    ''' </summary>
    CanMove = -1
    NoPermission = 0
    TargetIsChild = 1
    NodeIsDisabled = 2
    MediaConflict = 3
    WrongTypeDestinationAndMovedNode = 5
    ThereAreItemsWithTheSameNames = 6
    AutomaticDiscardingCodeIsSetOnFile = 7
    CannotMoveFileToGeneralArchive = 8
    CannotMoveToAgendaFolder = 9
    Other = 100
End Enum

#End Region

#Region "Interfaces"

Public Interface ICasheList(Of T)
    Sub Clear()
    ''' <summary>
    ''' These delegates are nested types, referenced as ICasheList(Of T).CasheClearEventHandler.
    ''' </summary>
    Delegate Sub CasheClearEventHandler(sender As Object, e As System.EventArgs)
    Delegate Sub CasheLoadEventHandler(sender As Object, e As System.EventArgs)
End Interface

#End Region
