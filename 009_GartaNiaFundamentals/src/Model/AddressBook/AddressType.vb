Namespace Model.AddressBook
    ''' <summary>
    ''' SKELETON
    ''' </summary>
    Public Class AddressType
        Inherits GartaNiaObject

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

    End Class
End Namespace
