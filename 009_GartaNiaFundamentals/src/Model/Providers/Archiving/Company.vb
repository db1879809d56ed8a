' Abstract contract for loading Company records from a start id; LoadNext returns them in a
' dictionary keyed by Integer.
Imports GartaNia.Fundamentals.Model.Archiving

Namespace Model.Providers.Archiving

    Public MustInherit Class Company
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Archiving.Company)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public MustOverride Function LoadNext(ByVal startId As Integer) As GartaNiaDictionary(Of Integer, GartaNia.Fundamentals.Model.Archiving.Company)

    End Class

End Namespace
