' Declares the abstract contract for ADOU records, where a concrete provider subclass supplies
' SelectAll, which returns them all as one list.
Imports GartaNia.Fundamentals.Model.AD


Namespace Model.Providers.AD

    Public MustInherit Class ADOU
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.AD.ADOU)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public MustOverride Function SelectAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AD.ADOU)

    End Class

End Namespace
