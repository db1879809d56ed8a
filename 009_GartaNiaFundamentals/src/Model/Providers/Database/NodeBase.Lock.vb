Namespace Model.Providers.Database

    Partial Public Class NodeBase

        ''' <summary>
        ''' Taken while the licence is checked and loaded, so that two threads do not both load it.
        ''' </summary>
        Private Shared ReadOnly LockObject As New Object

    End Class

End Namespace
