' Declares the abstract provider for surveys: loading, saving, deleting, lookup by customer, and
' tracking whether a survey was shown.
Namespace Model.Providers
Public MustInherit Class Survey
    Inherits ProviderBase(Of Model.LicenseManager.Survey)

    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.LicenseManager.Survey)
    Public MustOverride Function LoadById(ByVal surveyId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.Survey
    Public MustOverride Function Save(ByVal survey As GartaNia.Fundamentals.Model.LicenseManager.Survey) As Integer
    Public MustOverride Sub Delete(ByVal surveyId As Integer)
    ''' <summary>
    ''' Keyed by customer name plus an encrypted database name hash, and returns a single Survey.
    ''' </summary>
    Public MustOverride Function LoadByCustomer(ByVal customerName As String, ByVal encryptedDatabaseNameHash As Byte()) As Model.LicenseManager.Survey
    ''' <summary>
    ''' IsShown and MarkAsShown go together: the first reads the shown flag that the second sets,
    ''' both keyed by survey id.
    ''' </summary>
    Public MustOverride Function IsShown(ByVal surveyId As Integer) As Boolean
    Public MustOverride Sub MarkAsShown(ByVal surveyId As Integer)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

End Class
End Namespace
