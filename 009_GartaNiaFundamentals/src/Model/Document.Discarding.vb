Namespace Model
    Partial Public Class Document

        ' Read by 036's webhook JSON models; the same rules as File.Discarded and FileFolder.InDiscardingRecycleBin.
        Public ReadOnly Property Discarded As Boolean
            Get
                Return AutomaticDiscardingState = Enums.DiscardingState.Discarded
            End Get
        End Property

        ''' <summary>
        ''' True for both ways a document lands in the discarding recycle bin.
        ''' </summary>
        Public ReadOnly Property InDiscardingRecycleBin As Boolean
            Get
                Return AutomaticDiscardingState = Enums.DiscardingState.UserSelected OrElse
                    AutomaticDiscardingState = Enums.DiscardingState.ParentFolderSelected
            End Get
        End Property

    End Class
End Namespace
