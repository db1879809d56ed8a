' Organization item for a saved search that adds nothing beyond OrganizationItem's provider
' constructor.
Namespace Model.HierachyItems.Organization
    Public Class SavedSearch

        Inherits OrganizationItem

        Public Sub New(provider As Provider)

            MyBase.New(provider)

        End Sub


    End Class
End Namespace
