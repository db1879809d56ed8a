Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Part

Namespace Model.Providers
    ''' <summary>
    ''' Read-only contract: it declares only LoadById and Model_LoadAll, with no Save or Delete.
    ''' </summary>
    Public MustInherit Class CompanyPart
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Part.CompanyPart)

#Region " Constructors "

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region " Public "

        Public MustOverride Function LoadById(ByVal CompanyId As Integer) As GartaNia.Fundamentals.Model.Part.CompanyPart
        Public MustOverride Function Model_LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.CompanyPart)

#End Region

    End Class


End Namespace
