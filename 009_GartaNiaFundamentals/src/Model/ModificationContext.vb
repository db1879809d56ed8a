Namespace Model
    ''' <summary>
    ''' Context a provider is created with for the changes it makes. A provider keeps the one given
    ''' to its constructor (DefaultModificationContext); no caller reads members of it.
    ''' </summary>
    Public Class ModificationContext
    End Class
End Namespace
