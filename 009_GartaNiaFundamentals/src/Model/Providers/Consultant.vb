' Declares the abstract provider for consultant records: a concrete subclass must implement
' loading by id or in bulk, saving, deleting and the name check, while ProviderBase supplies the
' shared plumbing.
Namespace Model.Providers
Public MustInherit Class Consultant
    Inherits ProviderBase(Of Model.LicenseManager.Consultant)

    Public MustOverride Function LoadById(ByVal consultantId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.Consultant
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.LicenseManager.Consultant)
    Public MustOverride Function Save(ByVal consultant As GartaNia.Fundamentals.Model.LicenseManager.Consultant) As Integer
    Public MustOverride Sub Delete(ByVal consultantId As Integer)
    ''' <summary>
    ''' The Boolean's meaning comes from the implementation; the id is passed along with the account
    ''' text.
    ''' </summary>
    Public MustOverride Function CheckName(ByVal consultantId As Integer, ByVal account As String) As Boolean

    ''' <summary>
    ''' The class is MustInherit, so this constructor runs only from a subclass's constructor, which
    ''' passes its provider on to ProviderBase.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
End Class
End Namespace
