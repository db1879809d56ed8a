Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers


    ''' <summary>
    ''' Declares no members beyond the constructor, so everything comes from ProviderBase. Its
    ''' namespace is Providers, not Model.Part.
    ''' </summary>
    Public MustInherit Class PersonPart
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Part.PersonPart)


#Region " Constructors "

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region


    End Class

End Namespace
