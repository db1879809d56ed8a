Namespace Model
    ''' <summary>
    ''' SKELETON
    ''' </summary>
    Public Class TemplateArchiveFolder
        Inherits GartaNiaObject

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

    End Class
End Namespace
