' A File subtype that adds nothing but a Friend constructor.
Namespace Model.HierachyItems.Organization
    Public Class FileShortCut
        Inherits File
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub
    End Class
End Namespace
