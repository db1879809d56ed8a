' Declares, in the DigitalPost namespace, public classes that have no members, base types or
' behavior of their own.
Namespace DigitalPost

    Public Class Action

    End Class

    Public Class AdditionalDocument

    End Class

    Public Class AdditionalReplyData

    End Class

    Public Class AttentionData

    End Class

    Public Class ContactInfo

    End Class

    Public Class ContactPoint

    End Class

    Public Class ContentData

    End Class

    Public Class EntryPoint

    End Class

    ''' <summary>
    ''' Inside DigitalPost the name File binds to this class before an imported System.IO.File, so
    ''' that one needs full qualification here.
    ''' </summary>
    Public Class File

    End Class

    Public Class ForwardData

    End Class

    Public Class MessageBody

    End Class

    Public Class MessageHeader

    End Class

    Public Class ReplyData

    End Class

    Public Class Reservation

    End Class

    Public Class Sender

    End Class

    Public Class TechnicalDocument

    End Class

End Namespace
