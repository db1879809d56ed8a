' Abstract contract for loading Person records from a start id; LoadNext returns them in a
' dictionary keyed by Integer.
Imports GartaNia.Fundamentals.Model.Archiving

Namespace Model.Providers.Archiving

    Public MustInherit Class Person
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Archiving.Person)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public MustOverride Function LoadNext(ByVal startId As Integer) As GartaNiaDictionary(Of Integer, GartaNia.Fundamentals.Model.Archiving.Person)

    End Class

End Namespace
