Namespace Model
    ''' <summary>
    ''' The notes a document carries in memory (field _Notes), which 002's document copy and 003's
    ''' archiving and e-mail code read and set.
    ''' </summary>
    Partial Public Class Document

        Public Property Notes As GartaNiaObjectList(Of Note)
            Get
                Return _Notes
            End Get
            Set(value As GartaNiaObjectList(Of Note))
                _Notes = value
            End Set
        End Property

    End Class
End Namespace
